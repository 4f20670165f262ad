Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Web
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' General functions that the pages share: the session guard, the error log, the hospital
    ''' header of a print template and the database reads of the other classes.
    ''' </summary>
    Public Class GenFunction

        ''' <summary>
        ''' Sends a request whose session has no signed-in user to the sign-in page.
        ''' </summary>
        Public Sub CheckSession()
            If Trim(HttpContext.Current.Session("UserCode")) = "" Then
                HttpContext.Current.Response.Redirect("~/Login.aspx")
            End If
        End Sub

        ''' <summary>
        ''' Appends the time, the message, the exception and the two strings where given to the
        ''' site's log file, App_Data/ErrorLog.txt.
        ''' </summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal info1 As String, ByVal info2 As String)
            Dim entry As New StringBuilder()
            entry.AppendLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message)
            entry.AppendLine(ex.ToString())
            If info1 <> "" Then entry.AppendLine(info1)
            If info2 <> "" Then entry.AppendLine(info2)
            File.AppendAllText(HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt"), entry.ToString())
        End Sub

        ''' <summary>
        ''' Fills [HospitalName] and [HospitalAddress] in html from the hospital of hoCode, or of
        ''' the session's HoCode when hoCode is empty.
        ''' </summary>
        Public Sub HospitalInformation(ByRef html As String, ByVal hoCode As String)
            If hoCode = "" Then hoCode = Trim(HttpContext.Current.Session("HoCode"))
            Dim hospital As DataRow = New HospitalBLL().GetDatatable(hoCode).Rows(0)
            html = html.Replace("[HospitalName]", hospital("HospitalName")).Replace("[HospitalAddress]", hospital("Address"))
        End Sub

        ''' <summary>
        ''' Runs a query on the BloodBank connection string; values are bound in order to @p0,
        ''' @p1 and so on.
        ''' </summary>
        Friend Shared Function GetDataTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using cn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("BloodBank").ConnectionString), da As New NpgsqlDataAdapter(sql, cn)
                For i = 0 To values.Length - 1
                    da.SelectCommand.Parameters.AddWithValue("@p" & i, values(i))
                Next
                da.Fill(dt)
            End Using
            Return dt
        End Function

    End Class

End Namespace
