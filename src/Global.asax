<%@ Application Codebehind="Global.asax.vb" Inherits="AppFormacao.Global_asax" Language="vb" %>
