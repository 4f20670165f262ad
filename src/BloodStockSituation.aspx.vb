' Renders a printable blood stock table for the session's hospital code into PrintAreaDiv.
' Page_Load checks the session and runs LoadDetails, which logs any exception instead of
' rethrowing it. LoadDetails loads an HTML template and adds hospital information to it. It then
' fills the [CurDate], [BloodSituation] and [EnterBy] placeholders. The table is built from the
' stock rows held in _appDt: one row per bleed day from 1 to 42, then a cross-match count row and
' a stock count row, with one column per blood group.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Web.Mail
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text
Imports Cylaza.Mediware.CAS.Domain
Imports System.IO
Imports System.Linq

Partial Class BloodBank_BloodStockSituation
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    Dim _genFun As New GenFunction
    Dim BloodBank As New BloodBankBLL
    ''' <summary>
    ''' Stock rows for the session's HoCode, loaded once per LoadDetails call; the day cells and the
    ''' Stock row filter them by BLOODGROUPNAME, BLEEDAFTERDAYS, BAGNO and DAYSTOEXPIRE.
    ''' </summary>
    Dim _appDt As New DataTable
    Dim Usbll As New UserProfileBLL

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This runs before the Try, so anything it throws is not logged by the handler below.
        _genFun.CheckSession()

        Try

            LoadDetails()
        Catch ex As Exception
            ' A failure in LoadDetails, such as a missing template file or no user row for the
            ' session's UserCode, is only logged, and PrintAreaDiv keeps the content its markup
            ' gives it.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " + ex.Message + " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try


    End Sub

    Private Sub LoadDetails()

        Dim dv As DataView
        Dim BgDt As DataTable

        Dim TotalCal, tabletoCal As Integer

        Dim Row, Colm As String
        Dim Content As String = ""



        Dim strBloodUniWise As String = ""

        Dim strHTML As String = ""
        Dim sr As StreamReader = Nothing
        Dim fi As FileInfo = Nothing
        Dim stPath As String = ""

        ' The template is read from the Html folder under the application root, and a missing file
        ' makes OpenText throw.
        stPath = Server.MapPath("~") & "\Html\"


        fi = New FileInfo(stPath & "BloodStockSituationView.html")
        sr = fi.OpenText()
        ' Entities in the template are decoded before the placeholders are replaced, so the text
        ' later given to InnerHtml is raw HTML.
        strHTML = Server.HtmlDecode(sr.ReadToEnd())
        sr.Close()

        _genFun.HospitalInformation(strHTML, "")

        strHTML = strHTML.Replace("[CurDate]", DateTime.Now.ToString("dd/MM/yyyy"))
        Dim dt As DataTable

        Dim colCount As Integer = 0
        _appDt = BloodBank.BloodStockSituationDetails(Trim(Session("HoCode")))
        ' The bags with 1 to 42 days since bleeding; empty when there are none.
        dt = New DataView(_appDt, "BLEEDAFTERDAYS < = 42 AND BLEEDAFTERDAYS> 0 ", "", DataViewRowState.CurrentRows).ToTable
        dv = New DataView(dt)

        Dim dt2 As DataTable = dv.ToTable("", True, "BLOODGROUPNAME")
        colCount = dt2.Select.Count

        BgDt = BloodBank.GetBloodGroups("")

        Dim dr As DataRow()
        Dim dr1 As DataRow
        Dim bloodgroup As String = ""
        Dim dt3 As DataRow()
        Dim dr2 As DataRow

        Row = "<table width='100%' class='TableData' cellpadding='2' cellspacing='0'" + _
          " border='1' rules='cols' style='color:black;text-align:center;margin-top:0px;'><tr style='background:#e7e7e7; height:35px;'><td style='font-size:12px;' width:5%;><b>Day</b></td>"


        ' Header columns follow the row order of GetBloodGroups, and every later row walks BgDt in
        ' the same order, so the cells line up with these headers by position.
        For i = 0 To BgDt.Rows.Count - 1
            Row = Row + "<td style='font-size:12px;'><b>" + BgDt.Rows(i)("BGC_Alias") + "<b></td>"
        Next

        Row = Row + "</tr>"

        Dim Suffix As String = ""

        tabletoCal = 42

        ' Each pass adds one day row. Row accumulates across passes, while Colm, Content and
        ' strBloodUniWise are rebuilt on every pass, so the final table is the 42 day rows
        ' followed by one X-Matched row and one Stock row.
        For TotalCal = 1 To tabletoCal


            Dim LastDigit As Integer = TotalCal Mod 10
            Dim LastTwoDigits As Integer = TotalCal Mod 100
            Select Case LastDigit.ToString
                Case "1"
                    Suffix = "st"
                Case "2"
                    Suffix = "nd"
                Case "3"
                    Suffix = "rd"
                Case "4"
                    Suffix = "th"
                Case Else
                    Suffix = "th"
            End Select

            ' For 22, LastDigit 2 gives "nd". For 12, the same digit would also give "nd", but
            ' LastTwoDigits 12 falls in 10 to 20 and forces "th".
            If LastTwoDigits >= 10 AndAlso LastTwoDigits <= 20 Then
                Suffix = "th"
            End If


            Row = Row + "<tr>"
            ' Days below 10 get a leading zero, so day 3 shows as "03rd".
            If TotalCal < 10 Then

                Row = Row + "<td style='font-size:12px;width:5%;'><b>" + "0" & TotalCal & "" & Suffix & "<b></td>"
            Else
                Row = Row + "<td style='font-size:12px;width:5%;'><b>" & TotalCal & "" & Suffix & "<b></td>"
            End If
            For i = 0 To BgDt.Rows.Count - 1
                ' These are the rows of this group bled exactly TotalCal days ago, reduced to the
                ' first row per BAGNO so each bag is listed once even when it has several
                ' component rows. The match relies on BGC_Alias text equalling BLOODGROUPNAME.
                dr = _appDt.Select("BLOODGROUPNAME='" & BgDt.Rows(i)("BGC_Alias") & "' AND BLEEDAFTERDAYS=" & TotalCal & "").GroupBy(Function(r) r("BAGNO")).Select(Function(g) g.First).ToArray
                Dim Bags As String = ""
                Dim Bagstot As String = ""


                If dr.Count > 0 Then
                    If dr.Count <> Nothing Then
                        For Each dr1 In dr
                            Bags = ""
                            ' All rows of the bag are fetched again to collect every component
                            ' name. The names are joined with no separator, so bag B1 with
                            ' components X and Y yields "B1(XY)<br/>".
                            dt3 = _appDt.Select("BLOODGROUPNAME='" & dr1("BLOODGROUPNAME") & "' AND BLEEDAFTERDAYS=" & TotalCal & " AND BAGNO='" & dr1("BAGNO") & "' ")
                            If dt3.Count > 0 Then
                                If dt3.Count <> Nothing Then


                                    For Each dr2 In dt3
                                        Bags = Bags + dr2("COMPONENTNAME")

                                    Next


                                Else
                                    Bags = ""

                                End If
                            Else
                                Bags = ""

                            End If
                            If Bags <> "" Then

                                Bagstot = Bagstot & dr1("BAGNO") & "(" & Bags & ")<br/>"

                            End If

                        Next

                    End If

                Else

                    Bagstot = ""
                End If

                If Bagstot <> "" Then


                    bloodgroup = Bagstot

                Else
                    bloodgroup = ""

                End If

                ' A group with no bags on this day still gets an empty cell, which keeps the
                ' columns aligned.
                Row = Row + "<td style='font-size:12px;white-space: nowrap;word-wrap:break-word;'>" + bloodgroup + "<br/></td>"

            Next

            Row = Row + "</tr>"

            Colm = "<tr style='background:#e7e7e7; height:35px;font-size:18px;'><td><b>X-Matched</b></td>"
            Dim dtCrm As DataTable
            Dim drCrm() As DataRow
            Dim TempCrMatch As Integer = 0

            dtCrm = BloodBank.GetCrossMatchDataForPrint(Session("HoCode"))
            For i = 0 To BgDt.Rows.Count - 1
                TempCrMatch = 0
                If dtCrm.Rows.Count > 0 Then
                    ' Cross-match rows are counted per group by the [BloodGroup] column, and an
                    ' empty table gives 0 for every group.
                    drCrm = dtCrm.Select("[BloodGroup]='" & BgDt.Rows(i)("BGC_Alias") & "'")
                    TempCrMatch = drCrm.Count
                End If
                Colm = Colm + "<td>" & TempCrMatch & "</td>"

            Next
            Colm = Colm + "</tr>"

            Content = "<tr style='background:#e7e7e7; height:35px;font-size:18px;'><td><b>Stock</b></td>"

            For L = 0 To BgDt.Rows.Count - 1
                Dim dt4 As DataRow()
                Dim xStock As Integer = 0
                ' Stock counts rows with DAYSTOEXPIRE of zero or more, not distinct bags, and it
                ' ignores the 1-to-42 day window, so a bag with two component rows adds 2.
                dt4 = _appDt.Select("DAYSTOEXPIRE >= 0 AND BLOODGROUPNAME='" & BgDt.Rows(L)("BGC_Alias") & "'", "")
                xStock = dt4.Count
                Content = Content + "<td>" & xStock & "</td>"
            Next

            Content = Content + "</tr>"

            strBloodUniWise = Row + Colm + Content


        Next

        strBloodUniWise = strBloodUniWise + "</table>"
        strHTML = strHTML.Replace("[BloodSituation]", strBloodUniWise)
        dt = Usbll.GetDatatable("")
        ' This takes the UserName of the first user row matching the session's UserCode. If there
        ' is no match, the (0) index throws, and Page_Load logs it.
        Dim EnterBy As Object = dt.Select("[UserCode]='" & Session("UserCode") & "'")(0)("UserName")
        strHTML = strHTML.Replace("[EnterBy]", EnterBy)

        ' The finished template is placed as raw markup into the print div.
        PrintAreaDiv.InnerHtml = strHTML

    End Sub

End Class
