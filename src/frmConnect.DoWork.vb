' Builds a Visio drawing of the site at the top of a hierarchy and its roles, and lets the user
' pick a layout with six radio buttons. The worker handler opens a trace log, connects with the
' server and credentials typed on the form, reads the site that reports to no other site, and
' drops its main shape. It then calls the Draw routines, LevelSite and Regroup in a fixed order,
' saves, and closes. Form fields such as vApp, vDoc, vLayer, dblYLocation and Me.strSiteVersion
' carry state between this handler and those routines. The radio handlers keep exactly one button
' checked and set layoutIndex.
Imports Visio = Microsoft.Office.Interop.Visio
Imports Microsoft.ConfigurationManagement.ManagementProvider
Imports Microsoft.ConfigurationManagement.ManagementProvider.WqlQueryEngine
Imports System.IO
Imports System.Management

Partial Public Class frmConnect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole job on the UI thread when Draw is clicked: connect, build the Visio drawing
    ''' for the top-level site and its roles, save it, and optionally reopen it. Any exception is
    ''' logged and shown. The Finally block always reports completion and closes the form with
    ''' Cancel, even after a failure.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' Both listeners are taken off again in the Finally, so a later run adds its own only.
        Dim ConsoleTrace As New TextWriterTraceListener(Console.Out)
        Dim MapTrace As TextWriterTraceListener = Nothing
        Try
            Debug.Listeners.Add(ConsoleTrace)
            ' AutoFlush writes each Debug line to the console at once rather than on buffer fill.
            Debug.AutoFlush = True
            Dim MapStream As Stream = Nothing
            ' The log is named after the application title and sits in the current directory, so
            ' an existing log is appended to and successive runs build up in one file.
            If System.IO.File.Exists(My.Application.Info.Title & ".log") Then
                MapStream = System.IO.File.Open(My.Application.Info.Title & ".log", FileMode.Append)
            Else
                MapStream = System.IO.File.Create(My.Application.Info.Title & ".log")
            End If
            MapTrace = New TextWriterTraceListener(MapStream)
            Trace.Listeners.Add(MapTrace)
            ' With AutoFlush on, every Trace line reaches the file at once, so the log is complete
            ' up to the point of any exception caught below.
            Trace.AutoFlush = True
            Trace.WriteLine("")
            Trace.WriteLine("Start: " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Start: " & My.Computer.Clock.LocalTime)
            Trace.WriteLine("Connecting to " & txtServer.Text & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Connecting to " & txtServer.Text & ": " & My.Computer.Clock.LocalTime)
            ' Any failure to connect throws here and jumps to the Catch, before any Visio instance
            ' exists, so vApp is still whatever it held before this run.
            connection = ConnectToSMS(txtServer.Text, txtUser.Text, txtPassword.Text)
            Trace.WriteLine("Connected to " & txtServer.Text & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Connected to " & txtServer.Text & ": " & My.Computer.Clock.LocalTime)
            ' DoEvents lets the list box repaint the progress lines before the slower Visio
            ' start-up begins.
            Application.DoEvents()
            ' An unchecked CheckVisio gives a hidden Visio instance; a checked one shows the
            ' drawing as it is built.
            If CheckVisio.Checked = False Then
                vApp = New Visio.InvisibleApp
            Else
                vApp = New Visio.Application
            End If

            vDoc = vApp.Documents.Add("")
            vStencil = vApp.Documents.OpenEx(TEMPLATEPATH, 4)
            ' Layers are added to the first page of the new document before any shape is dropped.
            ' Each Add returns the new layer, and vLayer is overwritten every time, so only the
            ' lookup that follows decides which layer it ends up holding.
            vExistingLayers = vDoc.Pages(1).Layers
            vLayer = vExistingLayers.Add("Site")
            vLayer = vExistingLayers.Add("SQL")
            vLayer = vExistingLayers.Add("MP")
            vLayer = vExistingLayers.Add("SLP")
            vLayer = vExistingLayers.Add("CAP")
            vLayer = vExistingLayers.Add("DP")
            vLayer = vExistingLayers.Add("RP")
            vLayer = vExistingLayers.Add("SUP")
            vLayer = vExistingLayers.Add("FSP")
            vLayer = vExistingLayers.Add("BDP")
            vLayer = vExistingLayers.Add("DMP")
            vLayer = vExistingLayers.Add("SMP")
            vLayer = vExistingLayers.Add("SHV")
            vLayer = vExistingLayers.Add("PSP")
            vLayer = vExistingLayers.Add("AIS")
            vLayer = vExistingLayers.Add("OOB")
            vLayer = vExistingLayers.Add("RS")
            vLayer = vExistingLayers.Add("FEPSRS")
            vLayer = vExistingLayers.Add("FEPDW")
            vLayer = vExistingLayers.Add("FEPRC")
            ' Assign the Site layer to variable vLayer
            vLayer = vExistingLayers.ItemU("Site")

            Dim strSiteQuery As String
            ' An empty ReportingSiteCode selects sites that report to no other site, so this
            ' returns the top of the hierarchy. If several match, TopSiteCode and FirstSite end up
            ' with the last one.
            strSiteQuery = "SELECT * FROM SMS_Site where ReportingSiteCode=''"
            ' This first pass sets FirstSite; TopSiteCode is overwritten below.
            Dim topSites As IResultObject = connection.QueryProcessor.ExecuteQuery(strSiteQuery)
            ' Enumerate through the collection.
            For Each topSite As IResultObject In topSites
                TopSiteCode = topSite("SiteCode").StringValue.ToString()
                FirstSite = TopSiteCode
            Next
            Dim strSiteCode, strSiteServerName, strSiteSiteName, strSiteReportingSiteCode As String
            Dim strSiteVersion As String
            strSiteCode = Nothing

            Dim intSiteType As Integer
            strSiteServerName = Nothing
            strSiteReportingSiteCode = Nothing
            strSiteSiteName = Nothing
            intSiteType = 0
            strSiteVersion = Nothing
            strSiteQuery = "SELECT * FROM SMS_Site where ReportingSiteCode=''"
            ' TopSiteCode is cleared here and the second loop does not set it again, so it is
            ' still the empty string when passed to LevelSite later unless one of the Draw
            ' routines assigns it.
            TopSiteCode = ""
            topSites = connection.QueryProcessor.ExecuteQuery(strSiteQuery)
            ' Enumerate through the collection.
            For Each topSite As IResultObject In topSites
                ' Only the first row is read because of Exit For. If the query returns no rows,
                ' every value stays Nothing and strSiteVersion.StartsWith throws, which the Catch
                ' logs and reports.
                strSiteCode = topSite("SiteCode").StringValue.ToString()
                ' The Type property arrives as a string and is converted implicitly to Integer; a
                ' non-numeric value would throw here and end the run through the Catch.
                intSiteType = topSite("Type").StringValue.ToString
                strSiteServerName = topSite("ServerName").StringValue.ToString
                strSiteReportingSiteCode = topSite("ReportingSiteCode").StringValue.ToString
                strSiteSiteName = topSite("SiteName").StringValue.ToString
                strSiteVersion = topSite("Version").StringValue.ToString
                Exit For
            Next
            If CheckClient.Checked = True Then
                ' The resource count is fetched only when CheckClient is ticked; otherwise
                ' UserCount keeps its previous value and is not shown on the shape.
                UserCount = GetUserCount(connection, strSiteCode)
            End If
            ' Only the leading character is checked: a version such as "4.00.6487" gets the first
            ' label, and any other value, including one starting with 2 or 5, gets the second.
            If strSiteVersion.StartsWith("4") Then
                Me.strSiteVersion = "SCCM 2007"
            Else
                Me.strSiteVersion = "SMS 2003"
            End If
            ' Type 2 is logged as primary and type 1 as secondary; only the primary line
            ' upper-cases the code and server. Any other type is logged nowhere.
            If intSiteType = 2 Then
                Trace.WriteLine("Added Primary Site: " & strSiteCode.ToUpper() & ", " & strSiteServerName.ToUpper() & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("Added Primary Site: " & strSiteCode.ToUpper() & ", " & strSiteServerName.ToUpper() & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.SetSelected((ListBox1.Items.Count - 1), True)
                Application.DoEvents()
            ElseIf intSiteType = 1 Then
                Trace.WriteLine("Added Secondary Site: " & strSiteCode & ", " & strSiteServerName & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("Added Secondary Site: " & strSiteCode & ", " & strSiteServerName & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.SetSelected((ListBox1.Items.Count - 1), True)
                Application.DoEvents()
            End If
            ' The Then branch is empty on purpose, so a ticked CheckSeparateComponents skips
            ' dropping the site's main shape. The role Draw calls below still run.
            If CheckSeparateComponents.Checked = True Then ' Skip Level 1 drawings
            Else
                ' The master depends on both the site type and the version label. For any type
                ' other than 1 or 2 neither branch runs, and vFlowChartMaster keeps whatever it
                ' held before.
                If (intSiteType = 2) Then
                    If Me.strSiteVersion = "SCCM 2007" Then
                        vFlowChartMaster = vStencil.Masters("SCCM Primary Main")
                    Else
                        vFlowChartMaster = vStencil.Masters("Primary Site Main")
                    End If
                ElseIf (intSiteType = 1) Then
                    If Me.strSiteVersion = "SCCM 2007" Then
                        vFlowChartMaster = vStencil.Masters("SCCM Secondary Main")
                    Else
                        vFlowChartMaster = vStencil.Masters("Secondary Site Main")
                    End If
                End If

                ' The shape goes on the active page at the current dblXLocation and dblYLocation,
                ' then joins the Site layer held in vLayer.
                vToShape = vApp.ActivePage.Drop(vFlowChartMaster, dblXLocation, dblYLocation)
                vLayer.Add(vToShape, preserveMembers)
                If CheckClient.Checked = True Then
                    ' The five leading newlines push the label lines down inside the shape. A site
                    ' with code ABC on server SRV1 reads five blank lines, then ABC, SRV1, the
                    ' version label and "Total Resources = " followed by the count.
                    vToShape.Text = Environment.NewLine & Environment.NewLine & Environment.NewLine _
                                           & Environment.NewLine & Environment.NewLine & strSiteCode & Environment.NewLine & _
                                   strSiteServerName & Environment.NewLine & Me.strSiteVersion & Environment.NewLine & "Total Resources = " & UserCount.ToString

                Else
                    vToShape.Text = Environment.NewLine & Environment.NewLine & Environment.NewLine & _
                                   Environment.NewLine & Environment.NewLine & strSiteCode & Environment.NewLine & _
                                   strSiteServerName & Environment.NewLine & Me.strSiteVersion
                End If
                ' The dropped shape is kept in vFromShape at index SiteCount, and vToShape is
                ' cleared so the next drop starts fresh.
                vFromShape(SiteCount) = vToShape
                vToShape = Nothing
                ' Y moves down 3 drawing units, so the next shape lands below this one; from a Y
                ' of 10, for example, the next drop is at 7.
                dblYLocation = dblYLocation - 3
                vDoc.Pages.Item(1).Name = "SMS Hierarchy"
                Trace.WriteLine("Added Site: " & strSiteCode & " , " & strSiteServerName & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("Added Site: " & strSiteCode & " , " & strSiteServerName & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.SetSelected((ListBox1.Items.Count - 1), True)
                Application.DoEvents()
            End If

            ' Every role routine gets the same six values from the top site, in this fixed order,
            ' after the main shape is dropped.
            DrawSQL(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawMP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawSLP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawCAP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawRP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawDP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawBDP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawFSP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawSUP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawDMP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawSMP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawSHV(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawPSP(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawAIS(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawOOB(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawRS(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawFEPSRS(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawFEPDW(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            DrawFEPRC(strSiteCode, intSiteType, strSiteServerName, strSiteReportingSiteCode, strSiteSiteName, Me.strSiteVersion)
            LevelSite(TopSiteCode, 1)
            Regroup()
            ' The folder and file name are joined with no separator added, so SAVEFILELOCATION has
            ' to carry its own trailing separator.
            vDoc.SaveAs(SAVEFILELOCATION & SAVEFILENAME)
            vDoc.Close()
            ' Quitting ends the instance used for drawing, hidden or not, before an optional
            ' visible one is started to show the saved file.
            vApp.Quit()
            If CheckVisioOpen.Checked = True Then
                vApp = New Visio.Application

                vDoc = vApp.Documents.Open(SAVEFILELOCATION & SAVEFILENAME)
            End If
            ' Clearing both references and forcing a collection releases the COM objects held by
            ' this handler, which also covers the reopened instance; that Visio window stays open.
            vDoc = Nothing
            vApp = Nothing
            GC.Collect()
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ' The short message is always shown; the full exception text with stack trace is shown
            ' only when CheckDebug is ticked.
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then MessageBox.Show(ex.ToString)
            ' The drawing instance is quit, so no hidden Visio is left running after a failure.
            If vApp IsNot Nothing Then vApp.Quit()
        Finally
            ' The Finally runs after success and after a caught error alike, so "Finished" is
            ' always logged before the listeners are removed.
            Trace.WriteLine("Finished : " & My.Computer.Clock.LocalTime)
            ' The log is closed, so it is no longer held open once the run ends.
            Debug.Listeners.Remove(ConsoleTrace)
            ' MapTrace is still Nothing if opening the log file failed, so it is removed and
            ' closed only when it was created.
            If MapTrace IsNot Nothing Then
                Trace.Listeners.Remove(MapTrace)
                MapTrace.Close()
            End If

            ListBox1.Items.Add("Finished : " & My.Computer.Clock.LocalTime)
            ListBox1.SetSelected((ListBox1.Items.Count - 1), True)
            MsgBox("PROCESS COMPLETED", MsgBoxStyle.SystemModal, "SMSMap 1.5.3")

            ' The form always ends with DialogResult Cancel, whatever the outcome of the run.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Each Enter handler makes its own button the only checked one and sets layoutIndex to the
    ''' button's position, from 0 for RadioButton1 to 5 for RadioButton6.
    ''' </summary>
    Private Sub RadioButton1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.Enter
        ' Enter fires when the button gains focus by keyboard or mouse, so tabbing onto a button
        ' selects it and updates layoutIndex without a click.
        RadioButton1.Checked = True
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        layoutIndex = 0
    End Sub
    Private Sub RadioButton2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.Enter
        RadioButton1.Checked = False
        RadioButton2.Checked = True
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        layoutIndex = 1
    End Sub
    Private Sub RadioButton3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.Enter
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = True
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        layoutIndex = 2
    End Sub
    Private Sub RadioButton4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton4.Enter
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = True
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        layoutIndex = 3
    End Sub
    Private Sub RadioButton5_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton5.Enter
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = True
        RadioButton6.Checked = False
        layoutIndex = 4
    End Sub
    Private Sub RadioButton6_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton6.Enter
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = True
        layoutIndex = 5
    End Sub

End Class
