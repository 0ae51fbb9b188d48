' Stand-in for the PowerShell engine: the line protocol between this library and the pwsh-side
' bridge. Each message is one line: a marker character and one XML element. Values travel as
' small XML nodes (see PspWire.Node). This file is compiled into both sides.
Option Strict On
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq

Namespace PspWire
    Friend NotInheritable Class Wire
        Private Sub New()
        End Sub

        ''' <summary>Starts every protocol line; any other line on pwsh's output is plain text.</summary>
        Friend Const Marker As Char = ChrW(1)

        Friend Shared Function Format(ByVal message As XElement) As String
            Dim settings As New XmlWriterSettings()
            settings.OmitXmlDeclaration = True
            settings.NewLineHandling = NewLineHandling.Entitize
            settings.CheckCharacters = False
            Dim sb As New StringBuilder()
            Using w As XmlWriter = XmlWriter.Create(sb, settings)
                message.WriteTo(w)
            End Using
            Return Marker & sb.ToString().Replace(vbCr, "&#xD;").Replace(vbLf, "&#xA;")
        End Function

        Friend Shared Function Parse(ByVal line As String) As XElement
            If line Is Nothing OrElse line.Length = 0 OrElse line(0) <> Marker Then Return Nothing
            Using r As XmlReader = XmlReader.Create(New StringReader(line.Substring(1)), New XmlReaderSettings() With {.CheckCharacters = False})
                Return XElement.Load(r)
            End Using
        End Function

        Friend Shared Function Msg(ByVal kind As String, ByVal id As Integer) As XElement
            Return New XElement("m", New XAttribute("k", kind), New XAttribute("id", id))
        End Function

        ''' <summary>Text of a primitive value, the same on both sides.</summary>
        Friend Shared Function PrimitiveText(ByVal value As Object) As String
            If TypeOf value Is DateTime Then Return CType(value, DateTime).ToString("o", Globalization.CultureInfo.InvariantCulture)
            If TypeOf value Is IFormattable Then Return CType(value, IFormattable).ToString(If(TypeOf value Is Double OrElse TypeOf value Is Single, "R", Nothing), Globalization.CultureInfo.InvariantCulture)
            Return value.ToString()
        End Function

        ''' <summary>The short type name a primitive travels with, or Nothing if it is not one.</summary>
        Friend Shared Function PrimitiveType(ByVal value As Object) As String
            If value Is Nothing Then Return Nothing
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.String, TypeCode.Boolean, TypeCode.Char, TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16,
                     TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal, TypeCode.DateTime
                    If value.GetType().IsEnum Then Return Nothing
                    Return value.GetType().Name
            End Select
            If TypeOf value Is TimeSpan OrElse TypeOf value Is Guid OrElse TypeOf value Is Version OrElse TypeOf value Is Uri Then Return value.GetType().Name
            Return Nothing
        End Function

        Friend Shared Function ParsePrimitive(ByVal typeName As String, ByVal text As String) As Object
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Select Case typeName
                Case "String" : Return text
                Case "Boolean" : Return Boolean.Parse(text)
                Case "Char" : Return If(text.Length > 0, text(0), ChrW(0))
                Case "SByte" : Return SByte.Parse(text, inv)
                Case "Byte" : Return Byte.Parse(text, inv)
                Case "Int16" : Return Short.Parse(text, inv)
                Case "UInt16" : Return UShort.Parse(text, inv)
                Case "Int32" : Return Integer.Parse(text, inv)
                Case "UInt32" : Return UInteger.Parse(text, inv)
                Case "Int64" : Return Long.Parse(text, inv)
                Case "UInt64" : Return ULong.Parse(text, inv)
                Case "Single" : Return Single.Parse(text, inv)
                Case "Double" : Return Double.Parse(text, inv)
                Case "Decimal" : Return Decimal.Parse(text, inv)
                Case "DateTime" : Return DateTime.Parse(text, inv, Globalization.DateTimeStyles.RoundtripKind)
                Case "TimeSpan" : Return TimeSpan.Parse(text, inv)
                Case "Guid" : Return New Guid(text)
                Case "Version" : Return New Version(text)
                Case "Uri" : Return New Uri(text, UriKind.RelativeOrAbsolute)
            End Select
            Return text
        End Function

        ''' <summary>A primitive value node: &lt;v t="Int32"&gt;5&lt;/v&gt;.</summary>
        Friend Shared Function PrimitiveNode(ByVal value As Object) As XElement
            Return New XElement("v", New XAttribute("t", PrimitiveType(value)), PrimitiveText(value))
        End Function
    End Class
End Namespace
