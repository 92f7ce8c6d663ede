' Draws one site's server roles onto the active Visio page, with one method per role, each
' switched on by its own check box. The roles are reporting, distribution, state migration, server
' locator and device management points. Each method queries sms_systemresourcelist through the
' shared connection for the given site code. For each returned server it drops a stencil master at
' a random spot, labels it, puts it on the role's layer, and glues a dynamic connector from the
' shape in vFromShape(SiteCount) to it. All five share form-level Visio fields, so the caller must
' have set vApp, vStencil, vExistingLayers, connection and vFromShape(SiteCount) before calling
' any of them. An exception stops only the method it occurs in, after being logged and shown to
' the user.
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.ConfigurationManagement.ManagementProvider
Imports Microsoft.ConfigurationManagement.ManagementProvider.WqlQueryEngine
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO
Imports System.Management
Imports Visio = Microsoft.Office.Interop.Visio


Partial Public Class frmConnect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Escapes a value for use inside a single-quoted WQL literal; Nothing passes through unchanged
    ''' as Nothing.
    ''' </summary>
    Private Shared Function EscapeWqlString(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        ' Backslashes must be doubled before quotes are escaped, or the backslash added for each
        ' quote would itself be doubled; for example, a\b'c becomes a\\b'c and then a\\b\'c.
        Return value.Replace("\", "\\").Replace("'", "\'")
    End Function

    ''' <summary>
    ''' Adds one shape per reporting point server found for SiteCode, each connected to the current
    ''' site shape; only SiteCode and SiteServer are read here, and SiteServer is used just for log
    ''' text.
    ''' </summary>
    Private Sub DrawRP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            ' With the box unchecked the method does nothing: no query runs and no shapes are
            ' drawn.
            If CheckRP.Checked Then
                ' The layer is looked up before the query, so a failed lookup reaches the Catch
                ' before anything is drawn.
                vLayer = vExistingLayers.ItemU("RP")
                Dim strRPQuery As String = Nothing
                Dim strRPType As String = Nothing
                Dim strRPName As String = Nothing
                Dim strRPRole As String = Nothing
                Dim strRPSiteCode As String = Nothing

                Trace.WriteLine("   Searching for RP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for RP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' SiteCode is escaped because it is placed inside quotes in the WQL text.
                strRPQuery = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & EscapeWqlString(SiteCode) & "' AND RoleName='SMS Reporting Point'"
                ' The query goes through the form's shared connection, so that connection must be
                ' open when the method is called.
                Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(strRPQuery)
                ' The four fields are read from each row, but only ServerName affects what is
                ' drawn.
                For Each resource As IResultObject In queryResults
                    strRPType = resource("ResourceType").StringValue.ToString
                    strRPSiteCode = resource("SiteCode").StringValue.ToString
                    strRPName = resource("ServerName").StringValue.ToString
                    strRPRole = resource("RoleName").StringValue.ToString

                    If CheckSeparateComponents.Checked Then

                    Else
                        ' In VB an empty string equals Nothing, so rows with a blank ServerName
                        ' are skipped and no shape or connector is added for them.
                        If strRPName = Nothing Then Continue For

                        vFlowChartMaster = vStencil.Masters.Item("Reporting Point")
                        ' Rnd returns a value in [0,1), so each coordinate falls between 1 and the
                        ' whole part of dblXLocation or dblYLocation; with dblXLocation = 10 and
                        ' Rnd = 0.37, Int(3.7 + 1) gives X = 4.
                        vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                        ' The layer is fetched again for each shape because the connector step
                        ' below leaves vLayer pointing at the Connector layer.
                        vLayer = vExistingLayers.ItemU("RP")
                        vLayer.Add(vServerShape, preserveMembers)
                        ' The label is the role abbreviation over the upper-cased server name, for
                        ' example RP above SRV01.
                        vServerShape.Text = "RP" & Environment.NewLine & strRPName.ToUpper
                        vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                        ' The connector is dropped at the origin; gluing its ends below moves it
                        ' between the two shapes.
                        vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                        vBeginCell = vConnector.Cells("BeginX")
                        ' BeginX is glued to the centre of the shape stored at
                        ' vFromShape(SiteCount), so the caller must have filled that slot for the
                        ' current site.
                        vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                        vEndCell = vConnector.Cells("EndX")
                        vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                        ' Sending the connector to the back keeps the line drawn underneath both
                        ' shapes.
                        vConnector.SendToBack()
                        ' Connectors go on their own layer, apart from the role shapes.
                        vLayer = vExistingLayers.ItemU("Connector")
                        vLayer.Add(vConnector, preserveMembers)

                        Trace.WriteLine("   Added RP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Added RP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ' Selecting the newest entry scrolls ListBox1 so the latest progress line
                        ' stays visible.
                        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                        ' DoEvents lets the form repaint between rows of a long result set.
                        System.Windows.Forms.Application.DoEvents()

                    End If
                Next

            End If

        Catch ex As Exception
            ' Any exception ends the whole loop, so rows after the failing one are not drawn; the
            ' message goes to Trace, the list box and a message box.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation + vbOKOnly, "SMSMap 1.5.3")
            ' The full exception text, including the stack trace, is shown only when CheckDebug is
            ' ticked.
            If CheckDebug.Checked Then MessageBox.Show(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Adds distribution point shapes for SiteCode, choosing the query by SiteVersion and skipping
    ''' a row whose server name matches the row just before it.
    ''' </summary>
    Private Sub DrawDP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckDP.Checked Then
                vLayer = vExistingLayers.ItemU("DP")
                ' See if there is a 2nd or 3rd Distribution Point for the same site. We will not draw the icons again.
                Dim strDPQuery As String = Nothing
                ' nComp holds the result of comparing the current server name with the previous
                ' one; zero means they are the same.
                Dim nComp As Integer = 0
                ' strPrevDP starts as Nothing, so the first row always compares as different and
                ' is drawn.
                Dim strPrevDP As String = Nothing
                Dim strDPType As String = Nothing
                Dim strDPName As String = Nothing
                Dim strDPNALPath As String = Nothing

                Trace.WriteLine("   Searching for DP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for DP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' Only the exact string "SMS 2003" selects this query; any other value, including
                ' Nothing, uses the filtered query in the Else branch.
                If SiteVersion = "SMS 2003" Then
                    ' The query has no peer or resource-type filter, so every distribution point
                    ' row for the site is returned.
                    strDPQuery = "SELECT * FROM SMS_SystemResourceList WHERE RoleName='SMS Distribution Point' AND SiteCode='" & EscapeWqlString(SiteCode) & "'"
                    Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(strDPQuery)
                    For Each resource As IResultObject In queryResults
                        strDPNALPath = resource("NALPath").StringValue.ToString
                        strDPName = resource("ServerName").StringValue.ToString

                        ' String.Compare is case-sensitive and checks only against the row just
                        ' before; for rows SRV1, SRV1, SRV2, SRV1 the shapes drawn are SRV1, SRV2
                        ' and SRV1.
                        nComp = String.Compare(strDPName, strPrevDP)
                        If nComp <> 0 Then
                            If CheckSeparateComponents.Checked Then

                            Else
                                ' A blank name jumps to the label below, so strPrevDP is still
                                ' updated even though nothing is drawn.
                                If strDPName = Nothing Then GoTo JustContinue
                                vFlowChartMaster = vStencil.Masters.Item("Distribution Point")
                                vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                                vLayer = vExistingLayers.ItemU("DP")
                                vLayer.Add(vServerShape, preserveMembers)
                                vServerShape.Text = "DP" & Environment.NewLine & strDPName.ToUpper
                                vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                                vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                                vBeginCell = vConnector.Cells("BeginX")
                                ' As in the other roles, the connector starts at the site shape
                                ' held in vFromShape(SiteCount).
                                vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                                vEndCell = vConnector.Cells("EndX")
                                vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                                vConnector.SendToBack()
                                vLayer = vExistingLayers.ItemU("Connector")
                                vLayer.Add(vConnector, preserveMembers)

                                Trace.WriteLine("   Added DP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                                ListBox1.Items.Add("   Added DP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                                ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                                System.Windows.Forms.Application.DoEvents()

                            End If

                        End If
' Every row reaches this label, whether it was drawn, skipped as a repeat, or had a blank name.
JustContinue:
                        ' Recording the name here makes the next row compare against this row, not
                        ' against the last row that was drawn.
                        strPrevDP = strDPName

                    Next


                Else
                    ' For other versions, only rows with IsPeerDP='0' and ResourceType='Windows NT
                    ' Server' are returned, so rows of any other type are not drawn.
                    strDPQuery = "SELECT * FROM SMS_SystemResourceList WHERE RoleName='SMS Distribution Point' AND SiteCode='" & EscapeWqlString(SiteCode) & "' AND IsPeerDP='0' AND ResourceType='Windows NT Server'"
                    Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(strDPQuery)
                    For Each resource As IResultObject In queryResults
                        strDPNALPath = resource("NALPath").StringValue.ToString
                        strDPName = resource("ServerName").StringValue.ToString

                        ' The repeat check is the same as in the SMS 2003 branch, but uses its own
                        ' label so each loop jumps within itself.
                        nComp = String.Compare(strDPName, strPrevDP)
                        If nComp <> 0 Then
                            If CheckSeparateComponents.Checked Then

                            Else
                                ' A blank name skips drawing but still goes through JustContinue1,
                                ' so it becomes the previous name for the next row.
                                If strDPName = Nothing Then GoTo JustContinue1
                                vFlowChartMaster = vStencil.Masters.Item("Distribution Point")
                                vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                                vLayer = vExistingLayers.ItemU("DP")
                                vLayer.Add(vServerShape, preserveMembers)
                                vServerShape.Text = "DP" & Environment.NewLine & strDPName.ToUpper
                                vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                                vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                                vBeginCell = vConnector.Cells("BeginX")
                                vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                                vEndCell = vConnector.Cells("EndX")
                                vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))

                                ' Sending the connector to the back keeps it underneath the
                                ' distribution point shape and the site shape.
                                vConnector.SendToBack()
                                vLayer = vExistingLayers.ItemU("Connector")
                                vLayer.Add(vConnector, preserveMembers)

                                Trace.WriteLine("   Added DP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                                ListBox1.Items.Add("   Added DP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                                ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                                System.Windows.Forms.Application.DoEvents()

                            End If

                        End If
' This label belongs to this loop only; the SMS 2003 loop has its own label, JustContinue.
JustContinue1:
                        ' The previous-name value carries over between rows only within this loop,
                        ' since each query runs in a separate branch.
                        strPrevDP = strDPName

                    Next
                End If

            End If

        Catch ex As Exception
            ' A failure here also stops the remaining distribution point rows for this site, and
            ' the message is shown before the method returns.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation + vbOKOnly, "SMSMap 1.5.3")
            If CheckDebug.Checked Then MessageBox.Show(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Adds state migration point shapes for SiteCode, but only for sites whose SiteVersion is not
    ''' "SMS 2003".
    ''' </summary>
    Private Sub DrawSMP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckSMP.Checked Then
                ' Returning here, before the layer lookup and the query, leaves the page unchanged
                ' for SMS 2003 sites even when CheckSMP is ticked.
                If SiteVersion = "SMS 2003" Then Exit Sub
                vLayer = vExistingLayers.ItemU("SMP")
                Dim strSMPQuery As String = Nothing
                Dim strSMPType As String = Nothing
                Dim strSMPName As String = Nothing
                Dim strSMPRole As String = Nothing
                Dim strSMPSiteCode As String = Nothing

                Trace.WriteLine("   Searching for SMP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for SMP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' The role is chosen by its exact RoleName text in the WHERE clause, so a
                ' different spelling in the data would match no rows.
                strSMPQuery = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & EscapeWqlString(SiteCode) & "' AND RoleName='SMS State Migration Point'"
                Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(strSMPQuery)
                For Each resource As IResultObject In queryResults
                    strSMPType = resource("ResourceType").StringValue.ToString
                    strSMPSiteCode = resource("SiteCode").StringValue.ToString
                    strSMPName = resource("ServerName").StringValue.ToString
                    strSMPRole = resource("RoleName").StringValue.ToString

                    If CheckSeparateComponents.Checked Then

                    Else
                        ' As with the other roles, an empty ServerName counts as Nothing, and the
                        ' row is skipped without drawing.
                        If strSMPName = Nothing Then Continue For
                        vFlowChartMaster = vStencil.Masters.Item("State Migration Point")
                        vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                        vLayer = vExistingLayers.ItemU("SMP")
                        vLayer.Add(vServerShape, preserveMembers)
                        ' The label is SMP above the server name in upper case.
                        vServerShape.Text = "SMP" & Environment.NewLine & strSMPName.ToUpper
                        vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                        vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                        vBeginCell = vConnector.Cells("BeginX")
                        ' The connector runs from the current site's shape to the new state
                        ' migration point shape.
                        vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                        vEndCell = vConnector.Cells("EndX")
                        vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                        vConnector.SendToBack()
                        ' vLayer is left on the Connector layer after each row, so the next
                        ' iteration fetches the SMP layer again.
                        vLayer = vExistingLayers.ItemU("Connector")
                        vLayer.Add(vConnector, preserveMembers)

                        Trace.WriteLine("   Added SMP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Added SMP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                        ' DoEvents runs after each drawn row, so the form stays responsive while
                        ' many servers are added.
                        System.Windows.Forms.Application.DoEvents()

                    End If
                Next

            End If

        Catch ex As Exception
            ' An error is reported the same way as in the other draw methods, and no further state
            ' migration points are drawn for this site.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation + vbOKOnly, "SMSMap 1.5.3")
            If CheckDebug.Checked Then MessageBox.Show(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Adds server locator point shapes for SiteCode; unlike DrawSMP, it runs for every
    ''' SiteVersion.
    ''' </summary>
    Private Sub DrawSLP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckSLP.Checked Then
                ' This initial lookup is overwritten for each drawn row, but it runs once even
                ' when the query returns nothing.
                vLayer = vExistingLayers.ItemU("SLP")
                Dim strSLPQuery As String = Nothing
                Dim strSLPType As String = Nothing
                Dim strSLPName As String = Nothing
                Dim strSLPRole As String = Nothing
                Dim strSLPSiteCode As String = Nothing

                Trace.WriteLine("   Searching for SLP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for SLP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' Each call runs one query for one site, so drawing many sites means one query per
                ' site for this role.
                strSLPQuery = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & EscapeWqlString(SiteCode) & "' AND RoleName='SMS Server Locator Point'"
                Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(strSLPQuery)
                For Each resource As IResultObject In queryResults
                    strSLPType = resource("ResourceType").StringValue.ToString
                    strSLPSiteCode = resource("SiteCode").StringValue.ToString
                    strSLPName = resource("ServerName").StringValue.ToString
                    strSLPRole = resource("RoleName").StringValue.ToString

                    If CheckSeparateComponents.Checked Then

                    Else
                        ' Rows without a server name produce neither a shape nor a connector, so
                        ' no connector is left hanging loose.
                        If strSLPName = Nothing Then Continue For

                        vFlowChartMaster = vStencil.Masters.Item("Server Locator Point")
                        vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                        vLayer = vExistingLayers.ItemU("SLP")
                        vLayer.Add(vServerShape, preserveMembers)
                        ' Labelling with the upper-cased name makes names that differ only in case
                        ' look the same on the page.
                        vServerShape.Text = "SLP" & Environment.NewLine & strSLPName.ToUpper
                        vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                        vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                        vBeginCell = vConnector.Cells("BeginX")
                        vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                        vEndCell = vConnector.Cells("EndX")
                        vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                        ' The new connector is sent behind the shapes it joins.
                        vConnector.SendToBack()
                        vLayer = vExistingLayers.ItemU("Connector")
                        vLayer.Add(vConnector, preserveMembers)

                        Trace.WriteLine("   Added SLP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Added SLP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                        System.Windows.Forms.Application.DoEvents()

                    End If
                Next
            End If

        Catch ex As Exception
            ' The Catch is inside the method, so a failure here does not stop the caller from
            ' going on to the next role.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation + vbOKOnly, "SMSMap 1.5.3")
            If CheckDebug.Checked Then MessageBox.Show(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' This draws Device Management Point shapes in the same way as DrawRP, but on the DMP layer.
    ''' </summary>
    Private Sub DrawDMP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)
        Try
            If CheckDMP.Checked Then
                ' The DMP layer is looked up before anything is drawn, and looked up again for
                ' each row after the connector step.
                vLayer = vExistingLayers.ItemU("DMP")
                Dim strDMPQuery As String = Nothing
                Dim strDMPType As String = Nothing
                Dim strDMPName As String = Nothing
                Dim strDMPRole As String = Nothing
                Dim strDMPSiteCode As String = Nothing

                Trace.WriteLine("   Searching for DMP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for DMP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ' The query matches on the exact RoleName text, and the site code is escaped
                ' before it goes into the quotes.
                strDMPQuery = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & EscapeWqlString(SiteCode) & "' AND RoleName='SMS Device Management Point'"
                Dim queryResults As IResultObject = connection.QueryProcessor.ExecuteQuery(strDMPQuery)
                For Each resource As IResultObject In queryResults
                    strDMPType = resource("ResourceType").StringValue.ToString
                    strDMPSiteCode = resource("SiteCode").StringValue.ToString
                    strDMPName = resource("ServerName").StringValue.ToString
                    strDMPRole = resource("RoleName").StringValue.ToString

                    If CheckSeparateComponents.Checked Then

                    Else
                        ' A blank ServerName equals Nothing in VB, so that row is skipped.
                        If strDMPName = Nothing Then Continue For

                        vFlowChartMaster = vStencil.Masters.Item("Device Management Point")
                        vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                        vLayer = vExistingLayers.ItemU("DMP")
                        vLayer.Add(vServerShape, preserveMembers)
                        ' The label is DMP over the upper-cased server name.
                        vServerShape.Text = "DMP" & Environment.NewLine & strDMPName.ToUpper
                        vConnectorMaster = vStencil.Masters.Item("Dynamic Connector")
                        vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)
                        vBeginCell = vConnector.Cells("BeginX")
                        ' Gluing needs the site shape in vFromShape(SiteCount) to be the one drawn
                        ' for the current site.
                        vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))
                        vEndCell = vConnector.Cells("EndX")
                        vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))
                        vConnector.SendToBack()
                        vLayer = vExistingLayers.ItemU("Connector")
                        vLayer.Add(vConnector, preserveMembers)

                        Trace.WriteLine("   Added DMP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Added DMP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                        ' DoEvents lets the list box show the new progress line before the next
                        ' row is processed.
                        System.Windows.Forms.Application.DoEvents()

                    End If
                Next
            End If

        Catch ex As Exception
            ' A failure is logged to Trace and the list box, then shown in a message box, and the
            ' remaining device management point rows are not drawn.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation + vbOKOnly, "SMSMap 1.5.3")
            If CheckDebug.Checked Then MessageBox.Show(ex.ToString)

        End Try

    End Sub


End Class
