' Stand-in for Microsoft Visio and its interop assembly, a host program that can't run here.
' It keeps the drawing in memory, renders nothing, and on SaveAs writes the drawing as plain text
' (the page, its layout cells, each shape in drop order with its master, position, layers and
' text, and the two shapes that each connector joins) so that a reader can check it.
' A stencil is a text file with one master a line, a blank placeholder for its art: the master's
' name, then, after a "|", the layer that its shapes join when dropped, as a Visio master can carry.
' Only the members that SMSMap calls are here.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Visio

    Public Enum VisSectionIndices As Short
        visSectionObject = 1
    End Enum

    Public Enum VisRowIndices As Short
        visRowPageLayout = 24
    End Enum

    Public Class Application
        Public ReadOnly Property Documents As New Documents

        ''' <summary>The first page of the drawing added or opened last.</summary>
        Public ReadOnly Property ActivePage As Page
            Get
                Return Documents.LastDrawing.Pages(1)
            End Get
        End Property

        ''' <summary>
        ''' Quit has an empty body here. In Visio it closes the running instance.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class InvisibleApp
        Inherits Application
    End Class

    Public Class Documents
        Friend LastDrawing As Document

        Public Function Add(ByVal fileName As String) As Document
            ' The template file name is ignored, and each call starts an empty drawing with one
            ' page. Visio would base the drawing on the template.
            LastDrawing = New Document
            LastDrawing.Pages.List.Add(New Page)
            Return LastDrawing
        End Function

        Public Function OpenEx(ByVal fileName As String, ByVal flags As Short) As Document
            Dim stencil As New Document
            For Each line As String In File.ReadAllLines(fileName)
                Dim parts() As String = line.Split("|"c).Select(Function(part) part.Trim()).ToArray()
                If parts(0) <> "" Then stencil.Masters.List(parts(0)) = New Master With {.Name = parts(0), .LayerName = parts.ElementAtOrDefault(1)}
            Next
            Return stencil
        End Function

        Public Function Open(ByVal fileName As String) As Document
            If Not File.Exists(fileName) Then Throw New COMException("File not found: " & fileName)
            ' The file is only checked for existence and its content is never read, so this gives
            ' a new blank drawing. Visio would open the saved drawing.
            Return Add(fileName)
        End Function
    End Class

    Public Class Document
        Public ReadOnly Property Pages As New Pages
        Public ReadOnly Property Masters As New Masters

        Public Sub SaveAs(ByVal fileName As String)
            Dim page As Page = Pages(1)
            Dim text As New List(Of String)
            text.Add(Invariant("Page {0}, {1} x {2} in", page.Name, page.PageSheet.Cells("PageWidth").ResultIU, page.PageSheet.Cells("PageHeight").ResultIU))
            For Each layoutCell In page.PageSheet.LayoutCells
                text.Add(Invariant("PageLayout cell {0} = {1}", layoutCell.Key, layoutCell.Value.ResultIU))
            Next
            For Each shape As Shape In page.Shapes
                Dim line As String = Invariant("{0} {1} at {2}, {3}", page.Shapes.IndexOf(shape) + 1, shape.MasterName, shape.X, shape.Y)
                If shape.LayerNames.Count > 0 Then line &= " on " & String.Join(",", shape.LayerNames)
                If shape.Text <> "" Then line &= ": """ & shape.Text.Replace(vbCr, "").Replace(vbLf, "\n") & """"
                If shape.IsConnector Then
                    line &= Invariant(", joins {0} to {1}", page.Shapes.IndexOf(shape.Cells("BeginX").GluedTo) + 1, page.Shapes.IndexOf(shape.Cells("EndX").GluedTo) + 1)
                End If
                text.Add(line)
            Next
            File.WriteAllLines(fileName, text)
        End Sub

        Public Sub Close()
        End Sub

        Private Shared Function Invariant(ByVal format As String, ByVal ParamArray values() As Object) As String
            Return String.Format(CultureInfo.InvariantCulture, format, values)
        End Function
    End Class

    Public Class Pages
        Friend ReadOnly List As New List(Of Page)

        Default Public ReadOnly Property Item(ByVal index As Integer) As Page
            Get
                Return List(index - 1)
            End Get
        End Property
    End Class

    Public Class Page
        Public Property Name As String = "Page-1"
        Public ReadOnly Property Layers As New Layers
        Public ReadOnly Property PageSheet As New Shape(Nothing, 0, 0)
        Friend ReadOnly Shapes As New List(Of Shape)

        Public Sub New()
            PageSheet.Cells("PageWidth").ResultIU = 8.5
            PageSheet.Cells("PageHeight").ResultIU = 11
        End Sub

        Public Function Drop(ByVal objectToDrop As Object, ByVal xPos As Double, ByVal yPos As Double) As Shape
            If objectToDrop Is Nothing Then Throw New COMException("Invalid parameter: nothing to drop.")
            ' Only a Master can be dropped; any other object fails this cast. Visio's Drop also
            ' takes shapes and selections.
            Dim master As Master = CType(objectToDrop, Master)
            Dim shape As New Shape(master.Name, xPos, yPos)
            Shapes.Add(shape)
            If master.LayerName IsNot Nothing Then
                If Not Layers.Contains(master.LayerName) Then Layers.Add(master.LayerName)
                Layers(master.LayerName).Add(shape, 0)
            End If
            Return shape
        End Function

        ''' <summary>No layout engine is rebuilt: shapes stay where they were dropped.</summary>
        Public Sub Layout()
        End Sub

        ''' <summary>
        ''' CenterDrawing has an empty body, so shapes keep their dropped positions. Visio moves
        ''' them to the page's centre.
        ''' </summary>
        Public Sub CenterDrawing()
        End Sub

        ''' <summary>Sizes the page to the shapes other than connectors, each taken as one inch square.</summary>
        Public Sub ResizeToFitContents()
            Dim placed As List(Of Shape) = Shapes.FindAll(Function(s) Not s.IsConnector)
            If placed.Count = 0 Then Exit Sub
            PageSheet.Cells("PageWidth").ResultIU = placed.Max(Function(s) s.X) - placed.Min(Function(s) s.X) + 1
            PageSheet.Cells("PageHeight").ResultIU = placed.Max(Function(s) s.Y) - placed.Min(Function(s) s.Y) + 1
        End Sub
    End Class

    Public Class Layers
        Private ReadOnly List As New Dictionary(Of String, Layer)(StringComparer.OrdinalIgnoreCase)

        Public Function Add(ByVal name As String) As Layer
            List(name) = New Layer With {.Name = name}
            Return List(name)
        End Function

        Friend Function Contains(ByVal name As String) As Boolean
            Return List.ContainsKey(name)
        End Function

        Public Function ItemU(ByVal name As String) As Layer
            Return Item(name)
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Layer
            Get
                If Not Contains(name) Then Throw New COMException("Object name not found: layer " & name)
                Return List(name)
            End Get
        End Property
    End Class

    Public Class Layer
        Public Property Name As String

        Public Sub Add(ByVal shape As Shape, ByVal fPresMems As Short)
            If Not shape.LayerNames.Contains(Name) Then shape.LayerNames.Add(Name)
        End Sub
    End Class

    Public Class Masters
        Friend ReadOnly List As New Dictionary(Of String, Master)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal name As String) As Master
            Get
                If Not List.ContainsKey(name) Then Throw New COMException("Object name not found: master " & name)
                Return List(name)
            End Get
        End Property
    End Class

    Public Class Master
        Public Property Name As String
        Friend LayerName As String
    End Class

    Public Class Shape
        Public Property Text As String = ""
        Friend ReadOnly MasterName As String
        Friend ReadOnly X, Y As Double
        Friend ReadOnly LayerNames As New List(Of String)
        Friend ReadOnly LayoutCells As New SortedDictionary(Of Short, Cell)
        Private ReadOnly NamedCells As New Dictionary(Of String, Cell)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal masterName As String, ByVal x As Double, ByVal y As Double)
            Me.MasterName = masterName
            Me.X = x
            Me.Y = y
        End Sub

        Friend ReadOnly Property IsConnector As Boolean
            Get
                Return NamedCells.ContainsKey("BeginX") AndAlso NamedCells("BeginX").GluedTo IsNot Nothing
            End Get
        End Property

        Public Function Cells(ByVal localeSpecificCellName As String) As Cell
            ' Any cell name is created on first use, where Visio fails on a name that the shape
            ' lacks.
            If Not NamedCells.ContainsKey(localeSpecificCellName) Then NamedCells(localeSpecificCellName) = New Cell With {.Shape = Me}
            Return NamedCells(localeSpecificCellName)
        End Function

        ''' <summary>Gives a cell of the page-layout row by its cell index.</summary>
        Public Function CellsSRC(ByVal section As Short, ByVal row As Short, ByVal column As Short) As Cell
            ' The section and row are ignored, so every call addresses one row by its column
            ' alone.
            If Not LayoutCells.ContainsKey(column) Then LayoutCells(column) = New Cell With {.Shape = Me}
            Return LayoutCells(column)
        End Function

        ''' <summary>
        ''' SendToBack has an empty body, and drop order in SaveAs is unchanged. Visio would move
        ''' the shape to the back of the stacking order.
        ''' </summary>
        Public Sub SendToBack()
        End Sub
    End Class

    Public Class Cell
        Friend Shape As Shape
        Friend GluedTo As Shape

        Public Property ResultIU As Double

        ''' <summary>Internal units are inches, the only unit that SMSMap asks for.</summary>
        Public Property Result(ByVal unitsNameOrCode As Object) As Double
            Get
                Return ResultIU
            End Get
            Set(ByVal value As Double)
                ResultIU = value
            End Set
        End Property

        Public Sub GlueTo(ByVal cellObject As Cell)
            ' GlueTo records only the other cell's shape and moves nothing. Visio also moves this
            ' endpoint onto the target.
            GluedTo = cellObject.Shape
        End Sub
    End Class

End Namespace
