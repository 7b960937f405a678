' Code-behind for a master page; it adds nothing to MasterPage's own behavior.
Imports System.Web

Public Class SiteMobile
    Inherits System.Web.UI.MasterPage

End Class
