' Connects to a site server through the WQL provider and draws its site hierarchy on a Visio page,
' with one shape per site and a connector to its parent. The Connect button copies the form's
' choices into shared variables and settings, then runs the drawing work on the UI thread.
' LevelSite walks the hierarchy depth first by querying each site's children, and DrawSite draws
' each child with DrawSiteServer first and the role subs after it. vFromShape is used as a stack
' indexed by SiteCount: DrawSiteServer pushes each new site shape and LevelSite pops it once that
' site's children are done, so each connector starts at the shape on top. Load restores the saved
' choices and checks that Visio can start and that a file can be written in the working directory.
Imports System.Management
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Exception
Imports System.Windows.Forms

Imports Microsoft.ConfigurationManagement.ManagementProvider
Imports Microsoft.ConfigurationManagement.ManagementProvider.WqlQueryEngine

Partial Public Class frmConnect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every choice on the form to the shared save variables and to My.Settings, so the next
    ''' Load can restore them, then runs the whole query-and-draw pass. An exception from it is
    ''' written to the trace, the list box and a message box, plus the full exception text when
    ''' debug output is checked.
    ''' </summary>
    Private Sub butConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butConnect.Click
        Try
            SAVEFILELOCATION = TxtLocation.Text
            SAVEFILENAME = TxtName.Text
            My.Settings.SiteServer = txtServer.Text
            My.Settings.User = txtUser.Text
            My.Settings.Location = TxtLocation.Text
            My.Settings.Name = TxtName.Text
            My.Settings.Radio1 = RadioButton1.Checked
            My.Settings.Radio2 = RadioButton2.Checked
            My.Settings.Radio3 = RadioButton3.Checked
            My.Settings.Radio4 = RadioButton4.Checked
            My.Settings.Radio5 = RadioButton5.Checked
            My.Settings.Radio6 = RadioButton6.Checked

            My.Settings.AIS = CheckAIS.Checked
            My.Settings.BDP = CheckBDP.Checked
            My.Settings.CAP = CheckCAP.Checked
            My.Settings.ClientCount = CheckClient.Checked
            My.Settings.DMP = CheckDMP.Checked
            My.Settings.DP = CheckDP.Checked
            My.Settings.FSP = CheckFSP.Checked
            My.Settings.MP = CheckMP.Checked
            My.Settings.OOB = CheckOOB.Checked
            ' The PXE setting is stored from the CheckPSP box, and Load reads it back into that
            ' same box.
            My.Settings.PXE = CheckPSP.Checked
            My.Settings.RP = CheckRP.Checked
            My.Settings.RS = CheckRS.Checked
            My.Settings.SLP = CheckSLP.Checked
            My.Settings.SUP = CheckSUP.Checked
            My.Settings.SQLServer = CheckSQL.Checked
            My.Settings.SMP = CheckSMP.Checked
            My.Settings.SHV = CheckSHV.Checked
            My.Settings.FEPRC = CheckFEPRC.Checked
            My.Settings.FEPRS = CheckFEPSRS.Checked
            My.Settings.FEPDW = CheckFEPDW.Checked
            My.Settings.ServerComponents = CheckSeparateComponents.Checked
            My.Settings.VisioVisible = CheckVisio.Checked
            My.Settings.VisioOpen = CheckVisioOpen.Checked
            My.Settings.ClientCount = CheckClient.Checked
            My.Settings.Debug = CheckDebug.Checked

            ' The work runs here on the UI thread, as two threads must not drive one window. The
            ' button is disabled meanwhile because the Draw subs' DoEvents calls keep handling
            ' clicks.
            butConnect.Enabled = False
            BackgroundWorker1_DoWork(BackgroundWorker1, Nothing)
            butConnect.Enabled = True
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Setting Cancel before closing makes ShowDialog on this form return Cancel.
    ''' </summary>
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    'Manually Set Page Layout and Routing
    Public Sub SetPageLayoutAndRouting(ByVal targetPage As Visio.Page, ByVal cellIndex As Int16, ByVal cellValue As Int32)
        ' Writes one cell of the Page Layout row in the page sheet's object section: cellIndex
        ' picks the cell, and cellValue is set as its result in internal units. Only COM errors
        ' from Visio are caught and reported here, so any other exception goes to the caller.
        Try
            targetPage.PageSheet.CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowPageLayout, cellIndex).ResultIU = cellValue
        Catch ex As Runtime.InteropServices.COMException
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Restores the saved choices into the controls, then makes two startup checks, each of which
    ''' cancels and closes the form on failure: that a Visio instance can be created, and that a
    ''' file can be created and deleted in the working directory.
    ''' </summary>
    Private Sub frmConnect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim previousCrossThreadCheck As Boolean
            ' The previous setting is kept in previousCrossThreadCheck before cross-thread checks are
            ' turned off.
            previousCrossThreadCheck = Control.CheckForIllegalCrossThreadCalls
            ' With the check off, no call on a control raises an InvalidOperationException for
            ' the thread it comes from.
            Control.CheckForIllegalCrossThreadCalls = False
            ' A saved location is not copied back into the box. The box is filled with SAVENEWFILE
            ' only when the saved location is empty, and otherwise keeps its current text.
            If My.Settings.Location = "" Then
                TxtLocation.Text = SAVENEWFILE
            End If
            ' The name box takes FILENAME, not the saved name.
            TxtName.Text = FILENAME
            txtServer.Text = My.Settings.SiteServer
            txtUser.Text = My.Settings.User
            RadioButton1.Checked = My.Settings.Radio1
            RadioButton2.Checked = My.Settings.Radio2
            RadioButton3.Checked = My.Settings.Radio3
            RadioButton4.Checked = My.Settings.Radio4
            RadioButton5.Checked = My.Settings.Radio5
            RadioButton6.Checked = My.Settings.Radio6
            ' layoutIndex follows the restored button, as the Enter handlers set it.
            If RadioButton2.Checked Then layoutIndex = 1
            If RadioButton3.Checked Then layoutIndex = 2
            If RadioButton4.Checked Then layoutIndex = 3
            If RadioButton5.Checked Then layoutIndex = 4
            If RadioButton6.Checked Then layoutIndex = 5
            CheckAIS.Checked = My.Settings.AIS
            CheckBDP.Checked = My.Settings.BDP
            CheckCAP.Checked = My.Settings.CAP
            CheckDMP.Checked = My.Settings.DMP
            CheckDP.Checked = My.Settings.DP
            CheckFSP.Checked = My.Settings.FSP
            CheckMP.Checked = My.Settings.MP
            CheckOOB.Checked = My.Settings.OOB
            CheckPSP.Checked = My.Settings.PXE
            CheckRP.Checked = My.Settings.RP
            CheckRS.Checked = My.Settings.RS
            CheckSLP.Checked = My.Settings.SLP
            CheckSUP.Checked = My.Settings.SUP
            CheckSQL.Checked = My.Settings.SQLServer
            CheckSMP.Checked = My.Settings.SMP
            CheckSHV.Checked = My.Settings.SHV
            CheckFEPRC.Checked = My.Settings.FEPRC
            CheckFEPSRS.Checked = My.Settings.FEPRS
            CheckFEPDW.Checked = My.Settings.FEPDW
            CheckSeparateComponents.Checked = My.Settings.ServerComponents
            CheckVisio.Checked = My.Settings.VisioVisible
            CheckVisioOpen.Checked = My.Settings.VisioOpen
            CheckClient.Checked = My.Settings.ClientCount
            CheckDebug.Checked = My.Settings.Debug
            ' The invisible Visio instance is created only to prove that Visio can be started; it
            ' is quit and released right after this Try.
            vApp = New Visio.InvisibleApp
        Catch ex As Exception
            MsgBox("VISIO NOT INSTALLED" & System.Environment.NewLine & System.Environment.NewLine & "Visio is needed to draw the SMS hierarchy" & System.Environment.NewLine & System.Environment.NewLine & "Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Try
        ' The Nothing test skips Quit when the instance could not be created.
        If vApp IsNot Nothing Then
            vApp.Quit()
        End If
        vApp = Nothing
        'CHECK FILE ACCESS IS OK
        Try
            Dim fsmylogs As Stream
            Dim mylogs As TextWriterTraceListener
            ' The test file name is relative, so the file is made in the process's working
            ' directory. Removing a leftover copy first also tests delete permission.
            If My.Computer.FileSystem.FileExists("SMSMap.tst") Then My.Computer.FileSystem.DeleteFile("SMSMap.tst")
            fsmylogs = File.Create("SMSMap.tst")
            ' Create a TraceListener for the TextWriterTraceListener stream.
            mylogs = New TextWriterTraceListener(fsmylogs)
            ' Trace.Close closes every listener, including the one on the test file's stream, so
            ' the delete below is not blocked by an open handle.
            System.Diagnostics.Trace.Listeners.Add(mylogs)
            System.Diagnostics.Trace.Write("Test output")
            System.Diagnostics.Trace.Flush()
            System.Diagnostics.Trace.Close()
            If My.Computer.FileSystem.FileExists("SMSMap.tst") Then My.Computer.FileSystem.DeleteFile("SMSMap.tst")
        Catch ex As Exception
            MsgBox("Can not create or delete LOG file" & System.Environment.NewLine & System.Environment.NewLine & "Perhaps not enough permissions or need to run as Administrator" & System.Environment.NewLine & System.Environment.NewLine & "Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Shared, so it reads no form state and returns the connected manager for the caller to keep.
    ''' Example: on a machine whose host name is srv1, siteServer "SRV1" matches once both are
    ''' upper-cased, so Connect gets no credentials and userName and userPassword are ignored.
    ''' </summary>
    Public Shared Function ConnectToSMS(ByVal siteServer As String, ByVal userName As String, ByVal userPassword As String) As WqlQueryEngine.WqlConnectionManager

        Dim connection As New WqlQueryEngine.WqlConnectionManager()


        'We are checking to see if Hostname(computername) matches thus connecting with 
        'integrated security. If the computername and siteServer variable do not match then
        'we use the username and password variables in the else statement.

        If System.Net.Dns.GetHostName().ToUpper(System.Globalization.CultureInfo.CurrentCulture).Equals(siteServer.ToUpper(System.Globalization.CultureInfo.CurrentCulture)) Then
            connection.Connect(siteServer)
        Else
            connection.Connect(siteServer, userName, userPassword)
        End If

        Return connection
    End Function 'ConnectToSMS
    '*******************************************************************************************



    Private Sub LevelSite(ByVal Parent As String, ByVal Depth As Short)
        ' Recurses depth first through the site tree. Each call queries the sites that report to
        ' Parent, draws each one, descends into it, and then pops its shape from vFromShape.
        ' Example: top site T has child A, and A has child B. Starting with SiteCount 0, A is
        ' pushed at 1. The call for A draws B with a connector from vFromShape(1) and pushes B at
        ' 2. The call for B finds no children, then B and A are popped back to 0. An error stops
        ' the remaining siblings at this level only, because the caller's loop goes on.
        Try

            Dim SiteCode As String = Nothing
            Dim SiteType As Integer = Nothing
            Dim SiteServer As String = Nothing
            Dim ParentSiteCode As String = Nothing
            Dim SiteName As String = Nothing
            Dim SiteVersion As String = Nothing

            Dim strSiteVersion As String = Nothing

            ' Backslashes and single quotes are escaped so the code stays inside the quoted WQL
            ' string, and a Nothing parent is queried as an empty code. For example, A'B becomes
            ' A\'B.
            Dim safeParent As String = If(Parent, "").Replace("\", "\\").Replace("'", "\'")
            ' connection is the form-level manager and must already be connected before the first
            ' call.
            Dim enumerator As IResultObject = connection.QueryProcessor.ExecuteQuery("SELECT * FROM SMS_Site where ReportingSiteCode='" & safeParent & "'")

            'Get each row (aka item/shape in Visio) from the parent site collection returned 
            'above and assign all the properties to new variables. This requires
            'a loop to get all items from the enumerator.

            For Each manageObj As IResultObject In enumerator
                SiteCode = manageObj("SiteCode").StringValue.ToString()
                ' SiteType is an Integer, so the Type string is converted on assignment.
                ' DrawSiteServer draws only the values 2 and 1.
                SiteType = manageObj("Type").StringValue.ToString()
                SiteServer = manageObj("ServerName").StringValue.ToString()
                ParentSiteCode = manageObj("ReportingSiteCode").StringValue.ToString()
                SiteName = manageObj("SiteName").StringValue.ToString()
                strSiteVersion = manageObj("Version").StringValue.ToString()
                If CheckClient.Checked = True Then
                    UserCount = GetUserCount(connection, SiteCode)
                End If
                ' SCCM 2007 SP1 version = 4.00.6487.2000
                If strSiteVersion.StartsWith("4") Then
                    SiteVersion = "SCCM 2007"
                Else
                    SiteVersion = "SMS 2003"
                End If
                ' The site matching FirstSite is not drawn here, but its children are still
                ' visited, so the walk goes on below it.
                If SiteCode = FirstSite Then

                Else
                    DrawSite(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
                End If
                ' The recursion must come after the draw, so that the children find this site's
                ' shape on top of vFromShape when they glue their connectors.
                LevelSite(SiteCode, CShort(Depth + 1))
                ' Only a site that is not drawn, as the top site here, leaves SiteCount below 1:
                ' it is raised to 1, so the decrement below leaves it at 0, never below.
                If SiteCount < 1 Then
                    SiteCount = 1
                    ReDim Preserve vFromShape(SiteCount + 5)
                End If
                ' Pops this site's slot after its subtree is done. DrawSiteServer pushes exactly
                ' one slot per drawn site, even on error, so the counter returns to its value from
                ' before this site. ReDim Preserve trims the array to five spare slots above the
                ' top.
                SiteCount = SiteCount - 1
                ReDim Preserve vFromShape(SiteCount + 5)
            Next
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Draws one site: the site server shape comes first, because it pushes the site's shape onto
    ''' vFromShape, then the role subs follow in a fixed order. An exception that reaches this Try
    ''' skips every sub after the one that threw.
    ''' </summary>
    Private Sub DrawSite(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try

            DrawSiteServer(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawSQL(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawMP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawSLP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawCAP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawRP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawDP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawBDP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawFSP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawSUP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawDMP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawSMP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawSHV(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawPSP(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawAIS(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawOOB(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawRS(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawFEPSRS(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawFEPDW(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
            DrawFEPRC(SiteCode, SiteType, SiteServer, ParentSiteCode, SiteName, SiteVersion)
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Drops one site's shape on the Site layer at the current position, labels it, glues a
    ''' connector from the parent's shape on top of vFromShape, logs the site, and pushes the new
    ''' shape. Each call moves dblYLocation down by 2, so the sites come out in a column in the
    ''' order they are visited.
    ''' </summary>
    Private Sub DrawSiteServer(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try

            If CheckClient.Checked = True Then
                UserCount = GetUserCount(connection, SiteCode)
            End If
            'Drawing on Site Layer so switch to that Layer
            vLayer = vExistingLayers.ItemU("Site")
            ' Type 2 picks a primary master and type 1 a secondary master. For any other type,
            ' vFlowChartMaster keeps whatever master it last held.
            If SiteType = 2 Then
                If SiteVersion = "SCCM 2007" Then
                    vFlowChartMaster = vStencil.Masters.Item("SCCM Primary")
                Else
                    vFlowChartMaster = vStencil.Masters.Item("Primary Site")
                End If
            ElseIf SiteType = 1 Then
                If SiteVersion = "SCCM 2007" Then
                    vFlowChartMaster = vStencil.Masters.Item("SCCM Secondary")
                Else
                    vFlowChartMaster = vStencil.Masters.Item("Secondary Site")
                End If
            End If

            vToShape = vApp.ActivePage.Drop(vFlowChartMaster, dblXLocation, dblYLocation)
            'SET Text on Site Visio Shape
            vLayer.Add(vToShape, preserveMembers)
            If CheckClient.Checked = True Then
                ' The five leading line breaks push the label lines down within the shape's text.
                vToShape.Text = System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine & SiteCode.ToUpper & System.Environment.NewLine & SiteServer.ToUpper & System.Environment.NewLine & SiteVersion & System.Environment.NewLine & "Total Resources = " & UserCount.ToString
            Else
                vToShape.Text = System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine & SiteCode.ToUpper & System.Environment.NewLine & SiteServer.ToUpper & System.Environment.NewLine & SiteVersion
            End If

            ' A connector is drawn only once vFromShape has been allocated by an earlier push or
            ' pop. vFromShape(SiteCount) holds the shape of the site this one reports to.
            If vFromShape IsNot Nothing Then
                ' The connector master is looked up once and then reused for every later
                ' connector.
                If vConnectorMaster Is Nothing Then
                    vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                End If
                'DRAW CONNECTOR
                vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                vBeginCell = vConnector.Cells("BeginX")
                vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                vEndCell = vConnector.Cells("EndX")
                vEndCell.GlueTo(vToShape.Cells("AlignCenter"))
                ' Sending the connector to the back keeps it behind the site shapes it joins.
                vConnector.SendToBack()
                'Move to Connector Layer for Relation Shape
                vLayer = vExistingLayers.ItemU("Connector")
                vLayer.Add(vConnector, preserveMembers)
            End If

            If SiteType = 2 Then
                Trace.WriteLine("Added Primary Site: " & SiteCode & ", " & SiteServer & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("Added Primary Site: " & SiteCode & ", " & SiteServer & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                ' DoEvents lets the list box repaint and scroll to the new line during the long
                ' walk.
                Application.DoEvents()
            ElseIf SiteType = 1 Then
                Trace.WriteLine("Added Secondary Site: " & SiteCode & ", " & SiteServer & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("Added Secondary Site: " & SiteCode & ", " & SiteServer & " to Visio : " & My.Computer.Clock.LocalTime)
                ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                Application.DoEvents()
            End If
            ' Worked example: if dblYLocation starts at 10, the sites drawn next land at 10, 8 and
            ' 6.
            dblYLocation = dblYLocation - 2
            ' Push: the counter is raised before the shape is stored, and the array is resized to
            ' keep five spare slots, so index SiteCount is always in range.
            SiteCount = SiteCount + 1
            ReDim Preserve vFromShape(SiteCount + 5)
            vFromShape(SiteCount) = vToShape
            ' vToShape is cleared so that a later failed drop cannot push this site's shape a
            ' second time from the Catch below.
            vToShape = Nothing
        Catch ex As Exception
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString)
            End If
            ' LevelSite pops SiteCount after this site's children all the same, so the slot is
            ' pushed here too: it holds the shape if it was dropped, else Nothing, and the children
            ' then glue to no other site's shape.
            SiteCount = SiteCount + 1
            ReDim Preserve vFromShape(SiteCount + 5)
            vFromShape(SiteCount) = vToShape
            vToShape = Nothing
        End Try
    End Sub


End Class
