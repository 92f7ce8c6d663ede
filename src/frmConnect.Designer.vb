Partial Class frmConnect
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnect))
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TxtName = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.TxtLocation = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.butCancel = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.butConnect = New System.Windows.Forms.Button
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.CheckPSP = New System.Windows.Forms.CheckBox
        Me.CheckBDP = New System.Windows.Forms.CheckBox
        Me.CheckRP = New System.Windows.Forms.CheckBox
        Me.CheckDP = New System.Windows.Forms.CheckBox
        Me.CheckRS = New System.Windows.Forms.CheckBox
        Me.CheckOOB = New System.Windows.Forms.CheckBox
        Me.CheckAIS = New System.Windows.Forms.CheckBox
        Me.CheckFEPRC = New System.Windows.Forms.CheckBox
        Me.CheckFEPDW = New System.Windows.Forms.CheckBox
        Me.CheckFEPSRS = New System.Windows.Forms.CheckBox
        Me.CheckSHV = New System.Windows.Forms.CheckBox
        Me.CheckDMP = New System.Windows.Forms.CheckBox
        Me.CheckSMP = New System.Windows.Forms.CheckBox
        Me.CheckSUP = New System.Windows.Forms.CheckBox
        Me.CheckFSP = New System.Windows.Forms.CheckBox
        Me.CheckCAP = New System.Windows.Forms.CheckBox
        Me.CheckSLP = New System.Windows.Forms.CheckBox
        Me.CheckMP = New System.Windows.Forms.CheckBox
        Me.CheckSQL = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.CheckDebug = New System.Windows.Forms.CheckBox
        Me.CheckVisioOpen = New System.Windows.Forms.CheckBox
        Me.CheckClient = New System.Windows.Forms.CheckBox
        Me.CheckSeparateComponents = New System.Windows.Forms.CheckBox
        Me.CheckVisio = New System.Windows.Forms.CheckBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.TabPage1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        'ListBox1
        Me.ListBox1.BackColor = System.Drawing.Color.White
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(422, 50)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.ScrollAlwaysVisible = True
        Me.ListBox1.Size = New System.Drawing.Size(511, 290)
        Me.ListBox1.TabIndex = 0
        Me.ListBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ListBox1, "Log of site(s) being queried and components found." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(725, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(202, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "By Sample Author ( sample.author@mail.example )"
        'TabPage1
        Me.TabPage1.Controls.Add(Me.TxtName)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.TxtLocation)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.RadioButton6)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.butCancel)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.txtServer)
        Me.TabPage1.Controls.Add(Me.txtUser)
        Me.TabPage1.Controls.Add(Me.txtPassword)
        Me.TabPage1.Controls.Add(Me.butConnect)
        Me.TabPage1.Controls.Add(Me.RadioButton5)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.RadioButton1)
        Me.TabPage1.Controls.Add(Me.RadioButton4)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.RadioButton2)
        Me.TabPage1.Controls.Add(Me.RadioButton3)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(390, 286)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Connection"
        Me.TabPage1.UseVisualStyleBackColor = True
        'TxtName
        Me.TxtName.Location = New System.Drawing.Point(70, 117)
        Me.TxtName.Name = "TxtName"
        Me.TxtName.Size = New System.Drawing.Size(303, 20)
        Me.TxtName.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.TxtName, "Name of Visio document.")
        'Label12
        Me.Label12.Location = New System.Drawing.Point(6, 126)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 16)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Name:"
        'Label11
        Me.Label11.Location = New System.Drawing.Point(6, 97)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 16)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Location:"
        'TxtLocation
        Me.TxtLocation.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "Location", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TxtLocation.Location = New System.Drawing.Point(70, 93)
        Me.TxtLocation.Name = "TxtLocation"
        Me.TxtLocation.Size = New System.Drawing.Size(303, 20)
        Me.TxtLocation.TabIndex = 3
        Me.TxtLocation.Text = My.MySettings.Default.Location
        Me.ToolTip1.SetToolTip(Me.TxtLocation, "Location of Visio document." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If blank it will be SMSMap.vsd in the SM" & _
                "SMap installation directory." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If you enter a location this will be pre" & _
                "served until made blank and application closed." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        'Label10
        Me.Label10.Location = New System.Drawing.Point(262, 226)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 16)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "Circular Angle:"
        'Label1
        Me.Label1.Location = New System.Drawing.Point(6, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Site Server:"
        'RadioButton6
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Checked = My.MySettings.Default.Radio6
        Me.RadioButton6.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "Radio6", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.RadioButton6.Location = New System.Drawing.Point(358, 226)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton6.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.RadioButton6, "Configure Layout of Visio drawing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        Me.RadioButton6.UseVisualStyleBackColor = True
        'Label2
        Me.Label2.Location = New System.Drawing.Point(6, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "User:"
        'butCancel
        Me.butCancel.Location = New System.Drawing.Point(299, 253)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(72, 24)
        Me.butCancel.TabIndex = 6
        Me.butCancel.Text = "Cancel"
        'Label3
        Me.Label3.Location = New System.Drawing.Point(6, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Password:"
        'Label9
        Me.Label9.Location = New System.Drawing.Point(262, 201)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(93, 16)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Circular Simple:"
        'txtServer
        Me.txtServer.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "SiteServer", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtServer.Location = New System.Drawing.Point(70, 15)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(303, 20)
        Me.txtServer.TabIndex = 0
        Me.txtServer.Text = My.MySettings.Default.SiteServer
        Me.ToolTip1.SetToolTip(Me.txtServer, "SMS/ConfigMgr site server to query." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If you enter a server this will be preser" & _
                "ved until made blank and application closed." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        'txtUser
        Me.txtUser.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "User", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtUser.Location = New System.Drawing.Point(70, 41)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(303, 20)
        Me.txtUser.TabIndex = 1
        Me.txtUser.Text = My.MySettings.Default.User
        Me.ToolTip1.SetToolTip(Me.txtUser, "User creditals in this format." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "domain\user (example contoso\bob)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If you en" & _
                "ter creditals this will be preserved until made blank and application closed." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        'txtPassword
        Me.txtPassword.Location = New System.Drawing.Point(70, 67)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(303, 20)
        Me.txtPassword.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.txtPassword, "Enter password." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Password is masked and not preserved." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        'butConnect
        Me.butConnect.Location = New System.Drawing.Point(9, 253)
        Me.butConnect.Name = "butConnect"
        Me.butConnect.Size = New System.Drawing.Size(72, 24)
        Me.butConnect.TabIndex = 5
        Me.butConnect.Text = "Draw"
        Me.ToolTip1.SetToolTip(Me.butConnect, "Press to query site and create Visio diagram." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        'RadioButton5
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Checked = My.MySettings.Default.Radio5
        Me.RadioButton5.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "Radio5", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.RadioButton5.Location = New System.Drawing.Point(358, 201)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton5.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.RadioButton5, "Configure Layout of Visio drawing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        Me.RadioButton5.UseVisualStyleBackColor = True
        'Label8
        Me.Label8.Location = New System.Drawing.Point(262, 176)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(90, 16)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Flow Chart Angle:"
        'RadioButton1
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = My.MySettings.Default.Radio1
        Me.RadioButton1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "Radio1", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.RadioButton1.Location = New System.Drawing.Point(94, 176)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton1.TabIndex = 7
        Me.RadioButton1.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioButton1, "Configure Layout of Visio drawing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        Me.RadioButton1.UseVisualStyleBackColor = True
        'RadioButton4
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Checked = My.MySettings.Default.Radio4
        Me.RadioButton4.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "Radio4", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.RadioButton4.Location = New System.Drawing.Point(358, 176)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton4.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.RadioButton4, "Configure Layout of Visio drawing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        Me.RadioButton4.UseVisualStyleBackColor = True
        'Label5
        Me.Label5.Location = New System.Drawing.Point(6, 176)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Radial Center:"
        'Label7
        Me.Label7.Location = New System.Drawing.Point(6, 226)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Flow Chart Org:"
        'RadioButton2
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = My.MySettings.Default.Radio2
        Me.RadioButton2.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "Radio2", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.RadioButton2.Location = New System.Drawing.Point(94, 201)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton2.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.RadioButton2, "Configure Layout of Visio drawing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        Me.RadioButton2.UseVisualStyleBackColor = True
        'RadioButton3
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Checked = My.MySettings.Default.Radio3
        Me.RadioButton3.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "Radio3", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.RadioButton3.Location = New System.Drawing.Point(94, 226)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton3.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.RadioButton3, "Configure Layout of Visio drawing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " ")
        Me.RadioButton3.UseVisualStyleBackColor = True
        'Label6
        Me.Label6.Location = New System.Drawing.Point(6, 201)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Radial Curved:"
        'TabControl1
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 28)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(398, 312)
        Me.TabControl1.TabIndex = 7
        Me.TabControl1.TabStop = False
        'TabPage3
        Me.TabPage3.Controls.Add(Me.CheckPSP)
        Me.TabPage3.Controls.Add(Me.CheckBDP)
        Me.TabPage3.Controls.Add(Me.CheckRP)
        Me.TabPage3.Controls.Add(Me.CheckDP)
        Me.TabPage3.Controls.Add(Me.CheckRS)
        Me.TabPage3.Controls.Add(Me.CheckOOB)
        Me.TabPage3.Controls.Add(Me.CheckAIS)
        Me.TabPage3.Controls.Add(Me.CheckFEPRC)
        Me.TabPage3.Controls.Add(Me.CheckFEPDW)
        Me.TabPage3.Controls.Add(Me.CheckFEPSRS)
        Me.TabPage3.Controls.Add(Me.CheckSHV)
        Me.TabPage3.Controls.Add(Me.CheckDMP)
        Me.TabPage3.Controls.Add(Me.CheckSMP)
        Me.TabPage3.Controls.Add(Me.CheckSUP)
        Me.TabPage3.Controls.Add(Me.CheckFSP)
        Me.TabPage3.Controls.Add(Me.CheckCAP)
        Me.TabPage3.Controls.Add(Me.CheckSLP)
        Me.TabPage3.Controls.Add(Me.CheckMP)
        Me.TabPage3.Controls.Add(Me.CheckSQL)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(390, 286)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Points and Components"
        Me.TabPage3.UseVisualStyleBackColor = True
        'CheckPSP
        Me.CheckPSP.AutoSize = True
        Me.CheckPSP.Checked = My.MySettings.Default.PSP
        Me.CheckPSP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckPSP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "PSP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckPSP.Location = New System.Drawing.Point(6, 190)
        Me.CheckPSP.Name = "CheckPSP"
        Me.CheckPSP.Size = New System.Drawing.Size(113, 17)
        Me.CheckPSP.TabIndex = 59
        Me.CheckPSP.Text = "PXE Service Point"
        Me.CheckPSP.UseVisualStyleBackColor = True
        'CheckBDP
        Me.CheckBDP.AutoSize = True
        Me.CheckBDP.Checked = My.MySettings.Default.BDP
        Me.CheckBDP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBDP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "BDP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckBDP.Location = New System.Drawing.Point(6, 29)
        Me.CheckBDP.Name = "CheckBDP"
        Me.CheckBDP.Size = New System.Drawing.Size(142, 17)
        Me.CheckBDP.TabIndex = 58
        Me.CheckBDP.Text = "Branch Distribution Point"
        Me.CheckBDP.UseVisualStyleBackColor = True
        'CheckRP
        Me.CheckRP.AutoSize = True
        Me.CheckRP.Checked = My.MySettings.Default.RP
        Me.CheckRP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckRP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "RP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckRP.Location = New System.Drawing.Point(6, 213)
        Me.CheckRP.Name = "CheckRP"
        Me.CheckRP.Size = New System.Drawing.Size(99, 17)
        Me.CheckRP.TabIndex = 57
        Me.CheckRP.Text = "Reporting Point"
        Me.CheckRP.UseVisualStyleBackColor = True
        'CheckDP
        Me.CheckDP.AutoSize = True
        Me.CheckDP.Checked = My.MySettings.Default.DP
        Me.CheckDP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckDP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "DP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckDP.Location = New System.Drawing.Point(6, 98)
        Me.CheckDP.Name = "CheckDP"
        Me.CheckDP.Size = New System.Drawing.Size(105, 17)
        Me.CheckDP.TabIndex = 56
        Me.CheckDP.Text = "Distribution Point"
        Me.CheckDP.UseVisualStyleBackColor = True
        'CheckRS
        Me.CheckRS.AutoSize = True
        Me.CheckRS.Checked = True
        Me.CheckRS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckRS.Location = New System.Drawing.Point(6, 236)
        Me.CheckRS.Name = "CheckRS"
        Me.CheckRS.Size = New System.Drawing.Size(143, 17)
        Me.CheckRS.TabIndex = 55
        Me.CheckRS.Text = "Reporting Services Point"
        Me.CheckRS.UseVisualStyleBackColor = True
        'CheckOOB
        Me.CheckOOB.AutoSize = True
        Me.CheckOOB.Checked = True
        Me.CheckOOB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckOOB.Location = New System.Drawing.Point(6, 167)
        Me.CheckOOB.Name = "CheckOOB"
        Me.CheckOOB.Size = New System.Drawing.Size(151, 17)
        Me.CheckOOB.TabIndex = 54
        Me.CheckOOB.Text = "Out Of Band Service Point"
        Me.CheckOOB.UseVisualStyleBackColor = True
        'CheckAIS
        Me.CheckAIS.AutoSize = True
        Me.CheckAIS.Checked = True
        Me.CheckAIS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckAIS.Location = New System.Drawing.Point(6, 6)
        Me.CheckAIS.Name = "CheckAIS"
        Me.CheckAIS.Size = New System.Drawing.Size(214, 17)
        Me.CheckAIS.TabIndex = 53
        Me.CheckAIS.Text = "Asset Intelligence Synchronization Point"
        Me.CheckAIS.UseVisualStyleBackColor = True
        'CheckFEPRC
        Me.CheckFEPRC.AutoSize = True
        Me.CheckFEPRC.Checked = True
        Me.CheckFEPRC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckFEPRC.Location = New System.Drawing.Point(228, 190)
        Me.CheckFEPRC.Name = "CheckFEPRC"
        Me.CheckFEPRC.Size = New System.Drawing.Size(138, 17)
        Me.CheckFEPRC.TabIndex = 43
        Me.CheckFEPRC.Text = "FEP Report Component"
        Me.CheckFEPRC.UseVisualStyleBackColor = True
        'CheckFEPDW
        Me.CheckFEPDW.AutoSize = True
        Me.CheckFEPDW.Checked = True
        Me.CheckFEPDW.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckFEPDW.Location = New System.Drawing.Point(227, 236)
        Me.CheckFEPDW.Name = "CheckFEPDW"
        Me.CheckFEPDW.Size = New System.Drawing.Size(130, 17)
        Me.CheckFEPDW.TabIndex = 42
        Me.CheckFEPDW.Text = "FEP Data Warehouse"
        Me.CheckFEPDW.UseVisualStyleBackColor = True
        'CheckFEPSRS
        Me.CheckFEPSRS.AutoSize = True
        Me.CheckFEPSRS.Checked = True
        Me.CheckFEPSRS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckFEPSRS.Location = New System.Drawing.Point(227, 213)
        Me.CheckFEPSRS.Name = "CheckFEPSRS"
        Me.CheckFEPSRS.Size = New System.Drawing.Size(139, 17)
        Me.CheckFEPSRS.TabIndex = 41
        Me.CheckFEPSRS.Text = "FEP Reporting Services"
        Me.CheckFEPSRS.UseVisualStyleBackColor = True
        'CheckSHV
        Me.CheckSHV.AutoSize = True
        Me.CheckSHV.Checked = My.MySettings.Default.SHV
        Me.CheckSHV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSHV.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "SHV", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckSHV.Location = New System.Drawing.Point(227, 98)
        Me.CheckSHV.Name = "CheckSHV"
        Me.CheckSHV.Size = New System.Drawing.Size(165, 17)
        Me.CheckSHV.TabIndex = 52
        Me.CheckSHV.Text = "System Health Validator Point"
        Me.CheckSHV.UseVisualStyleBackColor = True
        'CheckDMP
        Me.CheckDMP.AutoSize = True
        Me.CheckDMP.Checked = My.MySettings.Default.DMP
        Me.CheckDMP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckDMP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "DMP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckDMP.Location = New System.Drawing.Point(6, 75)
        Me.CheckDMP.Name = "CheckDMP"
        Me.CheckDMP.Size = New System.Drawing.Size(152, 17)
        Me.CheckDMP.TabIndex = 51
        Me.CheckDMP.Text = "Device Management Point"
        Me.CheckDMP.UseVisualStyleBackColor = True
        'CheckSMP
        Me.CheckSMP.AutoSize = True
        Me.CheckSMP.Checked = My.MySettings.Default.SMP
        Me.CheckSMP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSMP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "SMP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckSMP.Location = New System.Drawing.Point(227, 75)
        Me.CheckSMP.Name = "CheckSMP"
        Me.CheckSMP.Size = New System.Drawing.Size(124, 17)
        Me.CheckSMP.TabIndex = 50
        Me.CheckSMP.Text = "State Migration Point"
        Me.CheckSMP.UseVisualStyleBackColor = True
        'CheckSUP
        Me.CheckSUP.AutoSize = True
        Me.CheckSUP.Checked = My.MySettings.Default.SUP
        Me.CheckSUP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSUP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "SUP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckSUP.Location = New System.Drawing.Point(227, 29)
        Me.CheckSUP.Name = "CheckSUP"
        Me.CheckSUP.Size = New System.Drawing.Size(133, 17)
        Me.CheckSUP.TabIndex = 49
        Me.CheckSUP.Text = "Software Update Point"
        Me.CheckSUP.UseVisualStyleBackColor = True
        'CheckFSP
        Me.CheckFSP.AutoSize = True
        Me.CheckFSP.Checked = My.MySettings.Default.FSP
        Me.CheckFSP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckFSP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "FSP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckFSP.Location = New System.Drawing.Point(6, 121)
        Me.CheckFSP.Name = "CheckFSP"
        Me.CheckFSP.Size = New System.Drawing.Size(126, 17)
        Me.CheckFSP.TabIndex = 48
        Me.CheckFSP.Text = "Fallback Status Point"
        Me.CheckFSP.UseVisualStyleBackColor = True
        'CheckCAP
        Me.CheckCAP.AutoSize = True
        Me.CheckCAP.Checked = My.MySettings.Default.CAP
        Me.CheckCAP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckCAP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "CAP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckCAP.Location = New System.Drawing.Point(6, 52)
        Me.CheckCAP.Name = "CheckCAP"
        Me.CheckCAP.Size = New System.Drawing.Size(117, 17)
        Me.CheckCAP.TabIndex = 47
        Me.CheckCAP.Text = "Client Access Point"
        Me.CheckCAP.UseVisualStyleBackColor = True
        'CheckSLP
        Me.CheckSLP.AutoSize = True
        Me.CheckSLP.Checked = My.MySettings.Default.SLP
        Me.CheckSLP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSLP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "SLP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckSLP.Location = New System.Drawing.Point(226, 6)
        Me.CheckSLP.Name = "CheckSLP"
        Me.CheckSLP.Size = New System.Drawing.Size(123, 17)
        Me.CheckSLP.TabIndex = 46
        Me.CheckSLP.Text = "Server Locator Point"
        Me.CheckSLP.UseVisualStyleBackColor = True
        'CheckMP
        Me.CheckMP.AutoSize = True
        Me.CheckMP.Checked = My.MySettings.Default.MP
        Me.CheckMP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckMP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "MP", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckMP.Location = New System.Drawing.Point(6, 144)
        Me.CheckMP.Name = "CheckMP"
        Me.CheckMP.Size = New System.Drawing.Size(115, 17)
        Me.CheckMP.TabIndex = 45
        Me.CheckMP.Text = "Management Point"
        Me.CheckMP.UseVisualStyleBackColor = True
        'CheckSQL
        Me.CheckSQL.AutoSize = True
        Me.CheckSQL.Checked = My.MySettings.Default.SQLServer
        Me.CheckSQL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSQL.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "SQLServer", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckSQL.Location = New System.Drawing.Point(227, 52)
        Me.CheckSQL.Name = "CheckSQL"
        Me.CheckSQL.Size = New System.Drawing.Size(81, 17)
        Me.CheckSQL.TabIndex = 44
        Me.CheckSQL.Text = "SQL Server"
        Me.CheckSQL.UseVisualStyleBackColor = True
        'TabPage2
        Me.TabPage2.Controls.Add(Me.CheckDebug)
        Me.TabPage2.Controls.Add(Me.CheckVisioOpen)
        Me.TabPage2.Controls.Add(Me.CheckClient)
        Me.TabPage2.Controls.Add(Me.CheckSeparateComponents)
        Me.TabPage2.Controls.Add(Me.CheckVisio)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(390, 286)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Options"
        Me.TabPage2.UseVisualStyleBackColor = True
        'CheckDebug
        Me.CheckDebug.AutoSize = True
        Me.CheckDebug.Location = New System.Drawing.Point(6, 97)
        Me.CheckDebug.Name = "CheckDebug"
        Me.CheckDebug.Size = New System.Drawing.Size(58, 17)
        Me.CheckDebug.TabIndex = 34
        Me.CheckDebug.Text = "Debug"
        Me.CheckDebug.UseVisualStyleBackColor = True
        'CheckVisioOpen
        Me.CheckVisioOpen.AutoSize = True
        Me.CheckVisioOpen.Checked = My.MySettings.Default.VisioOpen
        Me.CheckVisioOpen.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "VisioOpen", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckVisioOpen.Location = New System.Drawing.Point(6, 74)
        Me.CheckVisioOpen.Name = "CheckVisioOpen"
        Me.CheckVisioOpen.Size = New System.Drawing.Size(101, 17)
        Me.CheckVisioOpen.TabIndex = 32
        Me.CheckVisioOpen.Text = "Visio Stay Open"
        Me.CheckVisioOpen.UseVisualStyleBackColor = True
        'CheckClient
        Me.CheckClient.AutoSize = True
        Me.CheckClient.Checked = My.MySettings.Default.ClientCount
        Me.CheckClient.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "ClientCount", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckClient.Location = New System.Drawing.Point(6, 51)
        Me.CheckClient.Name = "CheckClient"
        Me.CheckClient.Size = New System.Drawing.Size(83, 17)
        Me.CheckClient.TabIndex = 31
        Me.CheckClient.Text = "Client Count"
        Me.CheckClient.UseVisualStyleBackColor = True
        'CheckSeparateComponents
        Me.CheckSeparateComponents.AutoSize = True
        Me.CheckSeparateComponents.Checked = My.MySettings.Default.ServerComponents
        Me.CheckSeparateComponents.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "ServerComponents", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckSeparateComponents.Location = New System.Drawing.Point(6, 5)
        Me.CheckSeparateComponents.Name = "CheckSeparateComponents"
        Me.CheckSeparateComponents.Size = New System.Drawing.Size(131, 17)
        Me.CheckSeparateComponents.TabIndex = 30
        Me.CheckSeparateComponents.Text = "Seperate Components"
        Me.CheckSeparateComponents.UseVisualStyleBackColor = True
        Me.CheckSeparateComponents.Visible = False
        'CheckVisio
        Me.CheckVisio.AutoSize = True
        Me.CheckVisio.Checked = My.MySettings.Default.VisioVisible
        Me.CheckVisio.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "VisioVisible", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckVisio.Location = New System.Drawing.Point(6, 28)
        Me.CheckVisio.Name = "CheckVisio"
        Me.CheckVisio.Size = New System.Drawing.Size(81, 17)
        Me.CheckVisio.TabIndex = 29
        Me.CheckVisio.Text = "Visio Visible"
        Me.CheckVisio.UseVisualStyleBackColor = True
        'ToolTip1
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        'frmConnect
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(945, 349)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SMSMap 1.5.3"
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
