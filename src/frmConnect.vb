' Holds the state of a connection form: designer-created controls, public fields for driving Visio
' through Office interop, a WQL connection manager, and file paths computed when the form is
' created. The server, user and password boxes and the connect and cancel buttons sit beside
' option check boxes spread over tab pages, plus a background worker. The fields are shared by
' every method of the class and, being public, by any code holding the form. The constructor only
' runs InitializeComponent, and the field initializers run before its body, so the time-stamped
' file name is fixed at construction. Option Strict Off permits late binding and implicit
' narrowing conversions throughout the class.
Option Strict Off
Imports System.Runtime

Imports Microsoft.Office.Interop
Imports Microsoft.ConfigurationManagement.ManagementProvider

Imports Microsoft.Win32

Imports System.ComponentModel
Imports System.Management
Imports System.Xml.XPath

Partial Public Class frmConnect
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True; on the finalizer path it is
        ' False and the container is left alone.
        If disposing Then
            ' components may be Nothing, so it is checked before Dispose is called on it.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Form cleanup runs whether or not disposing is True, and only after the
        ' container has been released.
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' These controls are declared WithEvents so that Handles clauses elsewhere in the class can
    ''' bind to their events.
    ''' </summary>
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents butConnect As System.Windows.Forms.Button
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TxtLocation As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents CheckPSP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBDP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckRP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckRS As System.Windows.Forms.CheckBox
    Friend WithEvents CheckOOB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAIS As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSHV As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDMP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSMP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSUP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckFSP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCAP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSLP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckMP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSQL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckFEPRC As System.Windows.Forms.CheckBox
    Friend WithEvents CheckFEPDW As System.Windows.Forms.CheckBox
    Friend WithEvents CheckFEPSRS As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CheckDebug As System.Windows.Forms.CheckBox
    Friend WithEvents CheckVisioOpen As System.Windows.Forms.CheckBox
    Friend WithEvents CheckClient As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSeparateComponents As System.Windows.Forms.CheckBox
    Friend WithEvents CheckVisio As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TxtName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
#End Region

    ''' <summary>
    ''' Every Visio reference starts as Nothing, so any member call on one before it is assigned
    ''' throws NullReferenceException.
    ''' </summary>
    Public vApp As Visio.Application = Nothing
    Public vDoc As Visio.Document = Nothing
    Public vLayer As Visio.Layer = Nothing
    Public vExistingLayers As Visio.Layers = Nothing
    ''' <summary>
    ''' VB array bounds are upper bounds, so this declares six slots, indices 0 through 5, each
    ''' initially Nothing.
    ''' </summary>
    Public vFromShape(5) As Visio.Shape
    Public vToShape As Visio.Shape = Nothing
    Public vServerShape As Visio.Shape = Nothing
    Public vConnector As Visio.Shape = Nothing
    Public vFlowChartMaster As Visio.Master = Nothing
    Public vConnectorMaster As Visio.Master = Nothing
    Public vStencil As Visio.Document = Nothing
    Public vPage As Visio.Page = Nothing
    Public dblXLocation As Double = 4.25
    Public dblYLocation As Double = 8.5
    Public vBeginCell As Visio.Cell = Nothing
    Public vEndCell As Visio.Cell = Nothing
    Public visCell As Visio.Cell = Nothing
    Public preserveMembers As Short = 0
    Public SiteCount As Integer = 0
    Public UserCount As Integer = 0
    Public layoutIndex As Short = 0
    Public dWidth As Double = 0
    Public dHeight As Double = 0
    ''' <summary>
    ''' Stays Nothing until assigned, so queries through it before then fail.
    ''' </summary>
    Public connection As WqlQueryEngine.WqlConnectionManager = Nothing
    ''' <summary>
    ''' These two start as Nothing but TopSiteCode starts as "". VB's = treats Nothing and "" as
    ''' equal, but calling a member such as Length on Nothing throws.
    ''' </summary>
    Public strSiteVersion As String = Nothing
    Public FirstSite As String = Nothing
    Public TopSiteCode As String = ""

    ''' <summary>
    ''' Built from the startup folder and product name; a product named Tool gives the startup
    ''' folder followed by \Tool.vss.
    ''' </summary>
    Public TEMPLATEPATH As String = Application.StartupPath & "\" & Application.ProductName & ".vss"

    ''' <summary>
    ''' Ends with a backslash so a file name such as FILENAME can be appended directly.
    ''' </summary>
    Public SAVENEWFILE As String = Application.StartupPath & "\"
    ''' <summary>
    ''' Each part comes from a separate read of Now and is not zero-padded, so 9:05:07 appears as
    ''' 9-5-7. As a result, these names do not sort chronologically as text.
    ''' </summary>
    Public FILENAME As String = Application.ProductName & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Now.Year.ToString & "_" & Now.Hour.ToString & "-" & Now.Minute.ToString & "-" & Now.Second.ToString & ".vsd"
    Public SAVEFILENAME As String = ""
    Public SAVEFILELOCATION As String = ""

    ''' <summary>
    ''' Six rows of four Int16 values, indexed layoutArray(row, column) with rows 0–5 and columns
    ''' 0–3; the last entry of the final row is -1, and all other entries are non-negative.
    ''' </summary>
    Private layoutArray(,) As System.Int16 = {{3, 3, 16, 1}, {3, 3, 22, 2}, {1, 2, 3, 1}, {2, 1, 1, 2}, {6, 1, 21, 2}, {6, 2, 0, -1}}

    ''' <summary>
    ''' The field initializers above have already run when this body starts, so FILENAME reflects
    ''' when the form object was created, not when a file is saved.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
