Imports System.Configuration
Imports System.Reflection
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the real window as a user does, in a folder of the test's own: writes the site server's
''' data for the provider's stand-in, opens frmConnect, fills its controls, clicks Draw and reads
''' what the run leaves. Message boxes are closed as they show and kept in Boxes.
''' </summary>
Public Class Harness
    Implements IDisposable

    ''' <summary>
    ''' Each harness gets its own folder under the temp path, kept unique by a new Guid. The same
    ''' path goes into TxtLocation and is the place the drawing and log are looked for.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "smsmap-test-" & Guid.NewGuid().ToString("N")) & "/"
    Public ReadOnly Boxes As New List(Of String)
    Public Form As SMSMap.frmConnect
    Public ListLines As New List(Of String)
    Private savedAs As String
    ''' <summary>
    ''' The shipped stencil is read from the source tree, four folders above the test binaries.
    ''' </summary>
    Private Shared ReadOnly Shipped As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/SMSMap.vss")

    Public Sub New(Optional ByVal stencilWithout As String = Nothing)
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        ' With the current folder and SMS_PROVIDER_DATA both pointing here, the provider's Connect
        ' finds the <server>.xml files that Server writes.
        Environment.SetEnvironmentVariable("SMS_PROVIDER_DATA", Folder)
        ' Settings are reset so that values a previous test saved do not carry into this one.
        Settings.Reset()
        Using probe As New SMSMap.frmConnect()
            ' A throwaway form gives the program's own TEMPLATEPATH. Lines starting with
            ' stencilWithout are dropped, so that master is absent and Masters.Item throws a
            ' COMException when the program asks for it.
            File.WriteAllLines(probe.TEMPLATEPATH, File.ReadAllLines(Shipped).Where(Function(line) stencilWithout Is Nothing OrElse Not line.StartsWith(stencilWithout)))
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Close()
        ' The current folder is moved off Folder first, because Windows will not delete a
        ' directory that is a process's current directory.
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(Folder, True)
    End Sub

    Public Shared ReadOnly Property Settings As ApplicationSettingsBase
        Get
            ' The settings object is reached by reflection, by full type name and its shared
            ' Default property.
            Return CType(GetType(SMSMap.frmConnect).Assembly.GetType("SMSMap.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        End Get
    End Property

    ''' <summary>Writes the server's data: the elements given, inside the file's root.</summary>
    Public Sub Server(ByVal name As String, ByVal instances As String)
        File.WriteAllText(Path.Combine(Folder, name & ".xml"), "<Provider>" & instances & "</Provider>")
    End Sub

    Public Function Open() As SMSMap.frmConnect
        Form = New SMSMap.frmConnect()
        Form.Show()
        ' DoEvents lets the shown form process its pending messages before its controls are
        ' filled.
        Application.DoEvents()
        Return Form
    End Function

    Public Function Control(Of T As Control)(ByVal name As String) As T
        ' Controls are found at any depth. Single throws when the name matches no control or more
        ' than one.
        Return CType(Form.Controls.Find(name, True).Single(), T)
    End Function

    Public Sub Check(ByVal name As String, ByVal value As Boolean)
        Control(Of CheckBox)(name).Checked = value
    End Sub

    ''' <summary>Opens the window, types server, user, password and this folder as Location, and clicks Draw.</summary>
    Public Sub Draw(ByVal server As String, Optional ByVal setUp As Action = Nothing)
        If Form Is Nothing OrElse Form.IsDisposed Then Open()
        Control(Of TextBox)("txtServer").Text = server
        Control(Of TextBox)("txtUser").Text = "corp\admin"
        Control(Of TextBox)("txtPassword").Text = "secret"
        Control(Of TextBox)("TxtLocation").Text = Folder
        If setUp IsNot Nothing Then setUp()
        Dim list As ListBox = Control(Of ListBox)("ListBox1")
        ' The output path is read after setUp, so a name that setUp changes is honoured.
        savedAs = Path.Combine(Folder, Control(Of TextBox)("TxtName").Text)
        ' PerformClick blocks until the run ends. A message box pumps messages, so this timer
        ' still ticks during the run and CloseBoxes shuts each box; without it a box would hang
        ' the test.
        Using closer As New Timer With {.Interval = 20}
            AddHandler closer.Tick, AddressOf CloseBoxes
            closer.Start()
            Control(Of Button)("butConnect").PerformClick()
        End Using
        ListLines = list.Items.Cast(Of Object).Select(Function(item) item.ToString()).ToList()
    End Sub

    Private Sub CloseBoxes(ByVal sender As Object, ByVal e As EventArgs)
        ' The open forms are copied first because closing one changes Application.OpenForms.
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf box Is SMSMap.frmConnect Then Continue For
            ' Each box is kept as title, "|", then the private msgbox_text field, read by
            ' reflection.
            Boxes.Add(box.Text & "|" & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            box.Close()
        Next
    End Sub

    ''' <summary>The saved drawing's lines, or Nothing when no drawing was saved.</summary>
    Public Function Drawing() As String()
        Return If(File.Exists(savedAs), File.ReadAllLines(savedAs), Nothing)
    End Function

    Public Function Log() As String
        ' Exactly one .log file must exist in the folder; none or several throw.
        Return File.ReadAllText(Directory.GetFiles(Folder, "*.log").Single())
    End Function

    ''' <summary>The drawing's lines for the shapes dropped from the master named.</summary>
    Public Function Shapes(ByVal master As String) As String()
        ' This matches SaveAs's shape lines, such as "3 Site at 1, 2". Escaping lets master names
        ' containing regex characters match literally.
        Return Drawing().Where(Function(line) Regex.IsMatch(line, "^\d+ " & Regex.Escape(master) & " at ")).ToArray()
    End Function

    Public Shared Function Site(ByVal code As String, ByVal type As Integer, ByVal serverName As String, ByVal parent As String, ByVal version As String) As String
        ' SiteName is built from the code, so Site("P01", …) gives SiteName="P01 site".
        Return String.Format("<SMS_Site SiteCode=""{0}"" Type=""{1}"" ServerName=""{2}"" ReportingSiteCode=""{3}"" SiteName=""{0} site"" Version=""{4}"" />", code, type, serverName, parent, version)
    End Function

    ''' <summary>
    ''' By default a role is not a peer distribution point, has a NALPath and is a Windows NT Server
    ''' resource. Pass extra or resourceType to change those.
    ''' </summary>
    Public Shared Function Role(ByVal site As String, ByVal roleName As String, ByVal serverName As String, Optional ByVal extra As String = "IsPeerDP=""0"" NALPath=""x""", Optional ByVal resourceType As String = "Windows NT Server") As String
        Return String.Format("<SMS_SystemResourceList SiteCode=""{0}"" RoleName=""{1}"" ServerName=""{2}"" ResourceType=""{3}"" {4} />", site, roleName, serverName, resourceType, extra)
    End Function
End Class
