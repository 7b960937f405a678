Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind for the page that creates a scheduled course session, available only to
''' authenticated users. On first load it fills a course list and a trainer list from the database
''' and shows the user's name and photo from session. On submit, CriarBt_Click checks the form
''' fields one by one, builds a geography point from the typed coordinates and inserts one row into
''' CoursesSchedule through the shared connection. All failures are written straight into the
''' response instead of being raised.
''' </summary>
Public Class Formacao
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' One connection per page instance: the list loaders let SqlDataAdapter.Fill open and close
    ''' it, and only CriarBt_Click opens it explicitly.
    ''' </summary>
    Dim con As New SqlConnection(My.Settings.TalvedexCon)
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If HttpContext.Current.User IsNot Nothing AndAlso HttpContext.Current.User.Identity.IsAuthenticated Then
            ' Lists are bound only on the first request, so on postback the dropdowns keep the
            ' user's choices from view state.
            If Not IsPostBack Then
                Call CarregarFormadores()
                Call CarregarCursos()
                Call CarregarDadosUtilizador()
            End If
        Else
            Response.Redirect("~/Default.aspx")
        End If
    End Sub

    Private Sub CarregarDadosUtilizador()
        UserNomeTxt.Text = Session("UserNome")
        ' Convert.ToString turns a missing session value into an empty string, so without a photo
        ' the image keeps its markup source.
        If (Convert.ToString(Session("UserPhoto")).Length > 0) Then
            ' The session photo is used as a base64 string and embedded directly as a data URI.
            UserImg.Attributes("src") = "data:image/jpg;base64," + Session("UserPhoto")
        End If
    End Sub

    Private Sub CarregarFormadores()
        Dim dt As New DataTable
        ' DISTINCT keeps a user who holds both listed roles from appearing twice through the join.
        ' The display name falls back to the email when fullname is null, and "order by 2" sorts
        ' by that name.
        Dim cmd As New SqlCommand("select distinct a.id,Nome=isnull(a.fullname,a.email)
                                    from users a
                                    join UsersRole b on (a.Id =b.UserId)
                                    where RoleId in ('8799B02D-8C96-4704-8443-27BE2AF64971','F5118740-97EE-4AFC-A2E0-8CA906B4D29A')
                                    order by 2 asc", con)
        Dim da = New SqlDataAdapter(cmd)

        Try
            da.Fill(dt)
            FormadorDrpLst.DataSource = dt
            FormadorDrpLst.DataValueField = "id"
            FormadorDrpLst.DataTextField = "Nome"
            FormadorDrpLst.DataBind()
        Catch ex As Exception
            Response.Write("CarregarFormadores: " + ex.Message)
        End Try
    End Sub

    Private Sub CarregarCursos()
        Dim dt As New DataTable
        ' Only courses with status 1 are offered, sorted by name.
        Dim cmd As New SqlCommand("select id,Nome=name from Courses where status=1 order by 2 asc", con)
        Dim da = New SqlDataAdapter(cmd)

        Try
            da.Fill(dt)
            CursoDroLst.DataSource = dt
            CursoDroLst.DataValueField = "id"
            CursoDroLst.DataTextField = "Nome"
            CursoDroLst.DataBind()
        Catch ex As Exception
            Response.Write("CarregarCursos: " + ex.Message)
        End Try
    End Sub

    Protected Sub CriarBt_Click(sender As Object, e As EventArgs) Handles CriarBt.Click
        Dim Local = New Microsoft.SqlServer.Types.SqlGeography()
        Dim Latitude, Longitude As Double
        Dim cmd As New SqlCommand("insert [CoursesSchedule] ([CourseId],[TeacherId],[CourseDate],[Status],[Vacancies],[Inscriptions],[Notes],[Local],[LocalCoordinates],[LastModifiedBy],[LastModifiedDate])
                                    values (@CourseId,@TeacherId,@CourseDate,@Status,@Vacancies,@Inscriptions,@Notes,@Local,@LocalCoordinates,@LastModifiedBy,@LastModifiedDate)", con)
        cmd.Parameters.Add("CourseId", SqlDbType.Int)
        cmd.Parameters.Add("TeacherId", SqlDbType.NVarChar)
        cmd.Parameters.Add("CourseDate", SqlDbType.Date)
        cmd.Parameters.Add("Status", SqlDbType.Bit)
        cmd.Parameters.Add("Vacancies", SqlDbType.Int)
        cmd.Parameters.Add("Inscriptions", SqlDbType.Int)
        cmd.Parameters.Add("Notes", SqlDbType.NVarChar)
        cmd.Parameters.Add("Local", SqlDbType.NVarChar)
        Dim localParm As SqlParameter = New SqlParameter("LocalCoordinates", SqlDbType.Udt)
        localParm.UdtTypeName = "Geography"
        cmd.Parameters.Add(localParm)
        cmd.Parameters.Add("LastModifiedBy", SqlDbType.NVarChar)
        cmd.Parameters.Add("LastModifiedDate", SqlDbType.DateTime)

        ' The checks run in a fixed order (course, trainer, date, vacancies, place, longitude,
        ' latitude), and only the first empty field is reported.
        If CursoDroLst.SelectedItem.Text.Length > 0 Then
            If FormadorDrpLst.SelectedItem.Text.Length > 0 Then
                If FormacaoDt.Text.Length > 0 Then
                    If VagasNum.Text.Length > 0 Then
                        If LocalTxt.Text.Length > 0 Then
                            If LongitudeTxt.Text.Length > 0 Then
                                If LatitudeTxt.Text.Length > 0 Then
                                    Try
                                        con.Open()
                                        ' Invariant culture means the decimal separator must be a
                                        ' dot: "38.72" parses to 38.72, while "38,72" throws. The
                                        ' exception message then shows whichever coordinates were
                                        ' already assigned, otherwise 0.
                                        Latitude = Double.Parse(LatitudeTxt.Text, System.Globalization.CultureInfo.InvariantCulture)
                                        Longitude = Double.Parse(LongitudeTxt.Text, System.Globalization.CultureInfo.InvariantCulture)
                                        ' If either coordinate is exactly 0, no point is built and
                                        ' the instance created at the top of the method is stored
                                        ' instead.
                                        If Latitude <> 0.00 AndAlso Longitude <> 0.00 Then
                                            ' Point takes latitude first, then longitude, then the
                                            ' spatial reference id.
                                            Local = Microsoft.SqlServer.Types.SqlGeography.Point(Latitude, Longitude, 4326)
                                        End If
                                        cmd.Parameters("CourseId").Value = CInt(CursoDroLst.SelectedValue)
                                        ' Both user ids are lowercased before storing, so
                                        ' TeacherId and LastModifiedBy are saved in one consistent
                                        ' case.
                                        cmd.Parameters("TeacherId").Value = FormadorDrpLst.SelectedValue.ToLower()
                                        cmd.Parameters("CourseDate").Value = CDate(FormacaoDt.Text)
                                        ' A new session always starts active with zero
                                        ' inscriptions and no notes.
                                        cmd.Parameters("Status").Value = True
                                        cmd.Parameters("Vacancies").Value = VagasNum.Text
                                        cmd.Parameters("Inscriptions").Value = 0
                                        cmd.Parameters("Notes").Value = DBNull.Value
                                        cmd.Parameters("Local").Value = LocalTxt.Text
                                        cmd.Parameters("LocalCoordinates").Value = Local
                                        cmd.Parameters("LastModifiedBy").Value = HttpContext.Current.User.Identity.GetUserId().ToLower()
                                        cmd.Parameters("LastModifiedDate").Value = Date.Now

                                        cmd.ExecuteNonQuery()
                                        ' Passing False means the request is not aborted, so no
                                        ' exception reaches the Catch block and Finally still
                                        ' closes the connection normally.
                                        Response.Redirect("~/Presencas.aspx", False)
                                    Catch ex As Exception
                                        Response.Write("CriarFormacao: " + ex.Message + " Latitude: " & Latitude & " Longitude: " & Longitude)
                                    Finally
                                        ' The connection is opened before the coordinates are
                                        ' parsed, so Finally must close it on parse errors as well
                                        ' as on insert errors.
                                        con.Close()
                                    End Try
                                Else
                                    Response.Write("Para criar uma formação, necessita de indicar a latitude!")
                                End If
                            Else
                                Response.Write("Para criar uma formação, necessita de indicar a longitude!")
                            End If
                        Else
                            Response.Write("Para criar uma formação, necessita de indicar o local!")
                        End If
                    Else
                        Response.Write("Para criar uma formação, necessita de indicar as vagas!")
                    End If
                Else
                    Response.Write("Para criar uma formação, necessita de indicar a data!")
                End If
            Else
                Response.Write("Para criar uma formação, necessita de selecionar o formador!")
            End If
        Else
            Response.Write("Para criar uma formação, necessita de selecionar a formação a criar!")
        End If
    End Sub

    Protected Sub SairBt_Click(sender As Object, e As EventArgs) Handles SairBt.Click
        ' Clears the OWIN authentication cookie and marks the session as logged out, so the next
        ' load of this page redirects to Default.aspx.
        System.Web.HttpContext.Current.GetOwinContext().Authentication.SignOut()
        Session("Logado") = "False"
        Response.Redirect("~/Default.aspx")
    End Sub
End Class
