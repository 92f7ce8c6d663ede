' Draws the SQL Server, management point, fallback status point and software update point servers
' of one site onto the active Visio page. Each Draw method runs only when its checkbox is ticked.
' It queries the site's system resource list through the Configuration Manager connection for one
' role name. For every returned server it drops a labelled shape at a random spot, puts the shape
' on that role's layer and glues a dynamic connector to it from the site's shape in
' vFromShape(SiteCount). The methods share the form's Visio fields (application, stencil, layers,
' vLayer and drop bounds), so the site shape, the named layers and the connection must exist
' before any of them is called.
Imports System.Management
Imports Microsoft.Office.Interop
Imports Microsoft.ConfigurationManagement.ManagementProvider
Imports Microsoft.Win32


Partial Public Class frmConnect
    Inherits System.Windows.Forms.Form

#Region " Draw SMS Components in Visio "

    ''' <summary>
    ''' Adds one shape per server holding the 'SMS SQL Server' role for SiteCode. SiteServer appears
    ''' only in log text, and failures surface through the catch block rather than to the caller.
    ''' </summary>
    Private Sub DrawSQL(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)

        Try

            ' With the SQL checkbox cleared the method does nothing, not even the query.
            If CheckSQL.Checked = True Then

                vLayer = vExistingLayers.Item("SQL")

                Dim strWQL As String = Nothing
                Dim strResourceType As String = Nothing
                Dim strServerName As String = Nothing
                Dim strSiteCode As String = Nothing
                Dim strRoleName As String = Nothing

                Trace.WriteLine("   Searching for SQL : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for SQL : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)

                ' Backslashes are doubled before quotes are escaped, so the backslash added in
                ' front of a quote is not doubled again. A site code A'B becomes 'A\'B', and C\D
                ' becomes 'C\\D'.
                strWQL = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS SQL Server'"

                ' An empty result draws nothing. An exception during the query or the loop stops
                ' drawing the remaining servers for this role.
                Dim queryResults As IResultObject = Me.connection.QueryProcessor.ExecuteQuery(strWQL)
                For Each resource As IResultObject In queryResults

                    strResourceType = resource("ResourceType").StringValue.ToString
                    strSiteCode = resource("SiteCode").StringValue.ToString
                    strServerName = resource("ServerName").StringValue.ToString
                    strRoleName = resource("RoleName").StringValue.ToString

                    ' When separate components are selected the row is read but no shape is drawn.
                    ' In VB, a string compared with = Nothing is also true when it is empty, so
                    ' rows with a blank ServerName are skipped too.
                    If CheckSeparateComponents.Checked = True Then

                    Else

                        'Give each server a shape
                        If strServerName = Nothing Then

                        Else
                            'https://code.msdn.microsoft.com/dynamically-change-eb7cb2b4

                            vFlowChartMaster = vStencil.Masters("SQL Server")
                            ' Rnd returns a value in [0,1), so with dblXLocation = 10 the X
                            ' position runs from Int(0 + 1) = 1 up to Int(10 * 0.95 + 1) =
                            ' Int(10.5) = 10. Positions are random, so two servers can land on top
                            ' of each other.
                            vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                            ' The layer is fetched again on every pass because the end of the
                            ' previous iteration left vLayer on the Connector layer.
                            vLayer = vExistingLayers.Item("SQL")
                            vLayer.Add(vServerShape, preserveMembers)
                            ' The role goes on the first line of the label and the upper-cased
                            ' server name on the second.
                            vServerShape.Text = "SQL" & Environment.NewLine & strServerName.ToUpper

                            vConnectorMaster = vStencil.Masters("Dynamic Connector")
                            ' The connector is dropped at the page origin; gluing its two ends
                            ' below moves it onto the shapes.
                            vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)

                            vBeginCell = vConnector.Cells("BeginX")
                            ' vFromShape(SiteCount) must already hold the shape of the site being
                            ' processed. Otherwise the line starts at another site, or a null
                            ' entry throws and ends the method.
                            vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))

                            vEndCell = vConnector.Cells("EndX")
                            vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))

                            ' Sending the connector to the back keeps the line from covering the
                            ' site and server shapes it joins.
                            vConnector.SendToBack()

                            vLayer = vExistingLayers.Item("Connector")
                            vLayer.Add(vConnector, preserveMembers)
                            Trace.WriteLine("   Added SQL to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                            ListBox1.Items.Add("   Added SQL to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                            ' Selecting the newest entry scrolls the log to it. DoEvents lets the
                            ' form repaint between drops, and it also lets other UI events run
                            ' while drawing is in progress.
                            ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                            Application.DoEvents()

                        End If

                    End If

                Next

            End If


        Catch ex As Exception
            ' Any failure here, such as a missing layer, master or site shape, is logged and
            ' shown. The method then returns normally, so the caller carries on.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)

            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            ' The full exception text with stack trace is shown only when the debug box is ticked.
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same flow as DrawSQL for servers holding the 'SMS Management Point' role, using
    ''' the Management Point master and the MP layer.
    ''' </summary>
    Private Sub DrawMP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)

        Try

            If CheckMP.Checked = True Then

                vLayer = vExistingLayers.Item("MP")

                'Get a list of MP servers
                Dim strWQL As String = Nothing
                Dim strResourceType As String = Nothing
                Dim strServerName As String = Nothing
                Dim strSiteCode As String = Nothing
                Dim strRoleName As String = Nothing

                Trace.WriteLine("   Searching for MP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                ListBox1.Items.Add("   Searching for MP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)

                ' Only the RoleName filter differs from the SQL query; the site code is escaped
                ' the same way before it is embedded.
                strWQL = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS Management Point'"

                Dim queryResults As IResultObject = Me.connection.QueryProcessor.ExecuteQuery(strWQL)
                For Each resource As IResultObject In queryResults

                    strResourceType = resource("ResourceType").StringValue.ToString
                    strSiteCode = resource("SiteCode").StringValue.ToString
                    strServerName = resource("ServerName").StringValue.ToString
                    strRoleName = resource("RoleName").StringValue.ToString

                    ' As with SQL servers, nothing is drawn when separate components are selected
                    ' or ServerName is blank.
                    If CheckSeparateComponents.Checked = True Then

                    Else

                        'Give each server a shape
                        If strServerName = Nothing Then

                        Else

                            vFlowChartMaster = vStencil.Masters("Management Point")
                            vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                            ' Reset on each pass because the previous server's connector step left
                            ' vLayer on the Connector layer.
                            vLayer = vExistingLayers.Item("MP")
                            vLayer.Add(vServerShape, preserveMembers)
                            vServerShape.Text = "MP" & Environment.NewLine & strServerName.ToUpper

                            vConnectorMaster = vStencil.Masters("Dynamic Connector")
                            vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)

                            vBeginCell = vConnector.Cells("BeginX")
                            ' Every management point is tied to the current site's shape, so
                            ' several MPs fan out from one site shape.
                            vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))

                            vEndCell = vConnector.Cells("EndX")
                            vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))

                            vConnector.SendToBack()

                            vLayer = vExistingLayers.Item("Connector")
                            vLayer.Add(vConnector, preserveMembers)
                            Trace.WriteLine("   Added MP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                            ListBox1.Items.Add("   Added MP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                            ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                            Application.DoEvents()

                        End If

                    End If

                Next

            End If

        Catch ex As Exception
            ' An error abandons the remaining MP rows but does not propagate.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)

            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Draws servers holding the 'SMS Fallback Status Point' role. Unlike SQL and MP, it skips
    ''' sites reported as SMS 2003.
    ''' </summary>
    Private Sub DrawFSP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)

        Try

            If CheckFSP.Checked = True Then

                ' A site whose SiteVersion argument equals "SMS 2003" gets no query and no shapes;
                ' any other text goes on.
                If SiteVersion = "SMS 2003" Then

                Else

                    vLayer = vExistingLayers.Item("FSP")

                    Dim strWQL As String = Nothing
                    Dim strResourceType As String = Nothing
                    Dim strServerName As String = Nothing
                    Dim strSiteCode As String = Nothing
                    Dim strRoleName As String = Nothing

                    ' This second check reads the form-level strSiteVersion rather than the
                    ' parameter. Both values must differ from "SMS 2003" for the query to run.
                    If strSiteVersion = "SMS 2003" Then

                    Else

                        Trace.WriteLine("   Searching for FSP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Searching for FSP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)

                        ' For site code P01 the filter reads SiteCode='P01' AND RoleName='SMS
                        ' Fallback Status Point'.
                        strWQL = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS Fallback Status Point'"

                        Dim queryResults As IResultObject = Me.connection.QueryProcessor.ExecuteQuery(strWQL)
                        For Each resource As IResultObject In queryResults

                            strResourceType = resource("ResourceType").StringValue.ToString
                            strSiteCode = resource("SiteCode").StringValue.ToString
                            strServerName = resource("ServerName").StringValue.ToString
                            strRoleName = resource("RoleName").StringValue.ToString

                            ' Blank server names and the separate-components option suppress
                            ' drawing here, just as for SQL and MP.
                            If CheckSeparateComponents.Checked = True Then

                            Else

                                'Give each server a shape
                                If strServerName = Nothing Then

                                Else

                                    vFlowChartMaster = vStencil.Masters("Fallback Status Point")
                                    ' Each FSP gets its own random spot within the same bounds the
                                    ' other roles use.
                                    vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                                    ' Set again per row because vLayer is left on the Connector
                                    ' layer after each connector.
                                    vLayer = vExistingLayers.Item("FSP")
                                    vLayer.Add(vServerShape, preserveMembers)
                                    vServerShape.Text = "FSP" & Environment.NewLine & strServerName.ToUpper

                                    vConnectorMaster = vStencil.Masters("Dynamic Connector")
                                    vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)

                                    vBeginCell = vConnector.Cells("BeginX")
                                    ' The begin point goes on the current site's shape and the end
                                    ' point on the new FSP shape, both at AlignCenter, so the
                                    ' connector stays attached when either shape is moved.
                                    vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))

                                    vEndCell = vConnector.Cells("EndX")
                                    vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))

                                    vConnector.SendToBack()

                                    vLayer = vExistingLayers.Item("Connector")
                                    vLayer.Add(vConnector, preserveMembers)
                                    Trace.WriteLine("   Added FSP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                                    ListBox1.Items.Add("   Added FSP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                                    ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                                    Application.DoEvents()

                                End If

                            End If

                        Next

                    End If

                End If

            End If

        Catch ex As Exception
            ' The error is logged to Trace and ListBox1 and shown to the user, and any FSP rows
            ' not yet drawn are dropped.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)

            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Draws servers holding the 'SMS Software Update Point' role, with the same two SMS 2003
    ''' guards as DrawFSP.
    ''' </summary>
    Private Sub DrawSUP(ByVal SiteCode As String, ByVal SiteType As Integer, ByVal SiteServer As String, ByVal ParentSiteCode As String, ByVal SiteName As String, ByVal SiteVersion As String)

        Try

            If CheckSUP.Checked = True Then

                ' Sites passed in as "SMS 2003" produce no SUP query or shapes.
                If SiteVersion = "SMS 2003" Then

                Else

                    vLayer = vExistingLayers.Item("SUP")

                    Dim strWQL As String = Nothing
                    Dim strResourceType As String = Nothing
                    Dim strServerName As String = Nothing
                    Dim strSiteCode As String = Nothing
                    Dim strRoleName As String = Nothing

                    ' Like the FSP case, this also requires the form-level strSiteVersion to
                    ' differ from "SMS 2003".
                    If strSiteVersion = "SMS 2003" Then

                    Else

                        Trace.WriteLine("   Searching for SUP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                        ListBox1.Items.Add("   Searching for SUP : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)

                        ' Uses the same quote and backslash escaping of SiteCode; only the role
                        ' name differs.
                        strWQL = "SELECT * FROM sms_systemresourcelist WHERE SiteCode='" & Replace(Replace(SiteCode, "\", "\\"), "'", "\'") & "' AND RoleName='SMS Software Update Point'"

                        Dim queryResults As IResultObject = Me.connection.QueryProcessor.ExecuteQuery(strWQL)
                        For Each resource As IResultObject In queryResults

                            strResourceType = resource("ResourceType").StringValue.ToString
                            strSiteCode = resource("SiteCode").StringValue.ToString
                            strServerName = resource("ServerName").StringValue.ToString
                            strRoleName = resource("RoleName").StringValue.ToString

                            If CheckSeparateComponents.Checked = True Then

                            Else

                                'Give each server a shape
                                If strServerName = Nothing Then

                                Else

                                    vFlowChartMaster = vStencil.Masters("Software Update Point")
                                    ' Each SUP gets a random position from 1 to roughly the drop
                                    ' bounds, as the other roles do.
                                    vServerShape = vApp.ActivePage.Drop(vFlowChartMaster, Int(dblXLocation * Rnd() + 1), Int(dblYLocation * Rnd() + 1))
                                    ' Re-fetched so the shape lands on the SUP layer rather than
                                    ' the Connector layer left over from the previous row.
                                    vLayer = vExistingLayers.Item("SUP")
                                    vLayer.Add(vServerShape, preserveMembers)
                                    vServerShape.Text = "SUP" & Environment.NewLine & strServerName.ToUpper

                                    vConnectorMaster = vStencil.Masters("Dynamic Connector")
                                    vConnector = vApp.ActivePage.Drop(vConnectorMaster, 0, 0)

                                    vBeginCell = vConnector.Cells("BeginX")
                                    ' Each SUP is linked from the current site's shape, so the
                                    ' site entry in vFromShape must be filled before this call.
                                    vBeginCell.GlueTo(vFromShape(SiteCount).Cells("AlignCenter"))

                                    vEndCell = vConnector.Cells("EndX")
                                    vEndCell.GlueTo(vServerShape.Cells("AlignCenter"))

                                    vConnector.SendToBack()

                                    vLayer = vExistingLayers.Item("Connector")
                                    vLayer.Add(vConnector, preserveMembers)
                                    Trace.WriteLine("   Added SUP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                                    ListBox1.Items.Add("   Added SUP to Visio : " & SiteServer.ToUpper & ": " & My.Computer.Clock.LocalTime)
                                    ListBox1.SetSelected(ListBox1.Items.Count - 1, True)
                                    ' Yields to the message loop after each SUP so the log and
                                    ' page update during long runs.
                                    Application.DoEvents()

                                End If

                            End If

                        Next

                    End If

                End If

            End If

        Catch ex As Exception
            ' As in the other methods, a failure ends SUP drawing for this site without
            ' rethrowing.
            Trace.WriteLine("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)
            ListBox1.Items.Add("Error = " & ex.Message & ": " & My.Computer.Clock.LocalTime)

            MsgBox("Error = " & ex.Message, MsgBoxStyle.Exclamation, "SMSMap 1.5.3")
            If CheckDebug.Checked = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try

    End Sub

#End Region

End Class
