' Stand-in for the site server's provider and its SDK (the ManagementProvider namespace and its
' WqlQueryEngine), which can't be had here. It answers the program's own WQL from one XML file for
' each site server, <server>.xml, in the folder that the environment variable SMS_PROVIDER_DATA
' names (the current folder where it is unset). Each element is an instance of the class that its
' name gives, its attributes are its properties and its child elements its embedded properties.
' Credentials are not checked: sign-in is not rebuilt. Only the members that SMSMap calls are here.
Imports System.Collections
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Namespace Microsoft.ConfigurationManagement.ManagementProvider

    ''' <summary>
    ''' A query's result (enumerate it for its instances), one instance (index it by property name)
    ''' or one property's value (StringValue).
    ''' </summary>
    Public Class IResultObject
        Implements IEnumerable(Of IResultObject)

        Private ReadOnly instances As IEnumerable(Of XElement)
        Private ReadOnly instance As XElement
        Private ReadOnly value As String

        Friend Sub New(ByVal instances As IEnumerable(Of XElement), ByVal instance As XElement, ByVal value As String)
            Me.instances = instances
            Me.instance = instance
            Me.value = value
        End Sub

        Public ReadOnly Property StringValue As String
            Get
                Return value
            End Get
        End Property

        ''' <summary>A property that the instance lacks reads as Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal propertyName As String) As IResultObject
            Get
                Return New IResultObject(Nothing, Nothing, WqlQueryEngine.WqlQueryProcessor.PropertyValue(instance, propertyName))
            End Get
        End Property

        Public ReadOnly Property EmbeddedProperties As Dictionary(Of String, IResultObject)
            Get
                Return instance.Elements().ToDictionary(Function(e) e.Name.LocalName, Function(e) New IResultObject(Nothing, e, Nothing), StringComparer.OrdinalIgnoreCase)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of IResultObject) Implements IEnumerable(Of IResultObject).GetEnumerator
            Return instances.Select(Function(e) New IResultObject(Nothing, e, Nothing)).GetEnumerator()
        End Function

        Private Function GetObjectEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace

Namespace Microsoft.ConfigurationManagement.ManagementProvider.WqlQueryEngine

    Public Class WqlConnectionManager
        Public Property QueryProcessor As WqlQueryProcessor

        Public Function Connect(ByVal serverName As String) As Boolean
            Dim folder As String = If(Environment.GetEnvironmentVariable("SMS_PROVIDER_DATA"), Directory.GetCurrentDirectory())
            Dim dataFile As String = Directory.GetFiles(folder, "*.xml").FirstOrDefault(Function(f) Path.GetFileName(f).Equals(serverName & ".xml", StringComparison.OrdinalIgnoreCase))
            If dataFile Is Nothing Then Throw New IOException("Cannot connect to the site server " & serverName & ", it does not answer")
            QueryProcessor = New WqlQueryProcessor With {.Data = XDocument.Load(dataFile).Root}
            Return True
        End Function

        Public Function Connect(ByVal serverName As String, ByVal userName As String, ByVal userPassword As String) As Boolean
            Return Connect(serverName)
        End Function
    End Class

    ''' <summary>
    ''' Reads SELECT * | SELECT [Class.]Prop, ... FROM Class [WHERE [Class.]Prop = literal AND ...],
    ''' with keywords and names in any case, string literals with \' and \\ escapes, and bare
    ''' numbers. Values compare as strings without regard to case, as WQL does.
    ''' </summary>
    Public Class WqlQueryProcessor
        Friend Data As XElement

        Private Shared ReadOnly Token As New Regex("\G\s*(?:'(?<literal>(?:\\.|[^'\\])*)'|(?<word>[\w.]+|[*,=]))")

        Public Function ExecuteQuery(ByVal query As String) As IResultObject
            Dim tokens As New List(Of Match)
            Dim position As Integer = 0
            Do While query.Substring(position).Trim() <> ""
                Dim found As Match = Token.Match(query, position)
                If Not found.Success Then Throw New ArgumentException("Invalid query: " & query)
                tokens.Add(found)
                position += found.Length
            Loop
            Dim index As Integer = 0
            Dim nextWord As Func(Of String) =
                Function()
                    If index >= tokens.Count OrElse Not tokens(index).Groups("word").Success Then Throw New ArgumentException("Invalid query: " & query)
                    index += 1
                    Return tokens(index - 1).Groups("word").Value
                End Function
            Dim expect As Action(Of String) =
                Sub(keyword)
                    If Not nextWord().Equals(keyword, StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Invalid query: " & query)
                End Sub

            expect("SELECT")
            Dim columns As New List(Of String) From {PropertyName(nextWord())}
            Do While index < tokens.Count AndAlso tokens(index).Groups("word").Value = ","
                index += 1
                columns.Add(PropertyName(nextWord()))
            Loop
            expect("FROM")
            Dim className As String = nextWord()
            Dim conditions As New List(Of KeyValuePair(Of String, String))
            If index < tokens.Count Then
                expect("WHERE")
                Do
                    Dim name As String = PropertyName(nextWord())
                    expect("=")
                    If index >= tokens.Count Then Throw New ArgumentException("Invalid query: " & query)
                    Dim literal As Match = tokens(index)
                    index += 1
                    If literal.Groups("word").Success AndAlso Not Regex.IsMatch(literal.Groups("word").Value, "^\d+(\.\d+)?$") Then Throw New ArgumentException("Invalid query: " & query)
                    conditions.Add(New KeyValuePair(Of String, String)(name, If(literal.Groups("literal").Success, Regex.Replace(literal.Groups("literal").Value, "\\(.)", "$1"), literal.Groups("word").Value)))
                    If index >= tokens.Count Then Exit Do
                    expect("AND")
                Loop
            End If

            Dim matching As IEnumerable(Of XElement) = Data.Elements().Where(
                Function(e) e.Name.LocalName.Equals(className, StringComparison.OrdinalIgnoreCase) AndAlso
                            conditions.All(Function(c) String.Equals(PropertyValue(e, c.Key), c.Value, StringComparison.OrdinalIgnoreCase)))
            If columns(0) <> "*" Then
                matching = matching.Select(Function(e) New XElement(e.Name, e.Attributes().Where(Function(a) columns.Contains(a.Name.LocalName, StringComparer.OrdinalIgnoreCase))))
            End If
            Return New IResultObject(matching.ToList(), Nothing, Nothing)
        End Function

        Private Shared Function PropertyName(ByVal word As String) As String
            Return word.Substring(word.LastIndexOf("."c) + 1)
        End Function

        Friend Shared Function PropertyValue(ByVal instance As XElement, ByVal name As String) As String
            Dim found As XAttribute = instance.Attributes().FirstOrDefault(Function(a) a.Name.LocalName.Equals(name, StringComparison.OrdinalIgnoreCase))
            Return If(found Is Nothing, Nothing, found.Value)
        End Function
    End Class

End Namespace
