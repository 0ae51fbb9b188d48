' Reads input objects from a text stream and writes output objects to one, as plain text lines or
' as XML marked by a CLIXML header line. PSDeserialize reads the first input line at once; if it
' matches the header ignoring case, the format becomes XML, and otherwise in text mode that line
' is returned by the first Deserialize call. Callers call Deserialize until it returns Nothing or
' AtEnd is true, then call End. PSSerialize writes the header once before its first XML object.
Imports System.IO
Imports System.Management.Automation

Namespace RalleNix.PowerShell
Friend Class Serialization
	Friend Enum DataFormat
		Text = 0
		XML = 1
		None = 2
	End Enum

	''' <summary>
	''' Starts as the requested format; the PSDeserialize constructor may switch it to XML after
	''' checking the first line.
	''' </summary>
	Protected format As DataFormat
	Protected streamName As String

	Protected Shared XmlCliTag As String = "#< CLIXML"


	Protected Sub New(ByVal dataFormatValue As DataFormat, ByVal streamName As String)
		format = dataFormatValue
		Me.streamName = streamName
	End Sub
End Class

Friend Class PSDeserialize
	Inherits Serialization

	Private atEndP As Boolean
	''' <summary>
	''' Holds the line read while checking for the header, so that text mode still returns it before
	''' any other line.
	''' </summary>
	Private firstLine As String
	Friend textReader As TextReader
	Private xmlDeserializer As Object
	Private xmlReader As System.Xml.XmlReader

	Friend Sub New(ByVal dataFormatValue As DataFormat, ByVal streamName As String, ByVal input As TextReader)
		MyBase.New(dataFormatValue, streamName)
		' With None the reader is never stored or read, so textReader stays Nothing for that
		' format.
		If dataFormatValue = DataFormat.None Then
			Return
		End If
		textReader = input
		firstLine = textReader.ReadLine()
		If String.Compare(firstLine, Serialization.XmlCliTag, StringComparison.OrdinalIgnoreCase) = 0 Then
			format = DataFormat.XML
		End If
		Select Case format
			Case DataFormat.XML
				xmlReader = System.Xml.XmlReader.Create(textReader)
			Case DataFormat.Text
		End Select
	End Sub


	Friend Function Deserialize() As Object
		Select Case format
			Case DataFormat.Text
				If AtEnd Then
					Return Nothing
				End If
				Dim line As String
				' Example: input lines "a" and "b" give "a" from firstLine, then "b", then Nothing
				' with atEndP set, and every later call returns Nothing without reading.
				If firstLine IsNot Nothing Then
					line = firstLine
					firstLine = Nothing
					Return line
				End If
				line = textReader.ReadLine()
				If line Is Nothing Then
					atEndP = True
				End If
				Return line
			Case DataFormat.XML
				Dim xml As String = ""
				Return xmlDeserializer.Deserialize(xml)
			Case DataFormat.None
				atEndP = True
				Return Nothing
		End Select
		Return Nothing
	End Function

	Friend Sub [End]()
		Select Case format
			Case DataFormat.XML
			Case DataFormat.Text
		End Select
	End Sub

	Friend ReadOnly Property AtEnd() As Boolean
		Get
			Select Case format
				Case DataFormat.XML
					Return xmlDeserializer.Done
				Case DataFormat.Text
					Return atEndP
				Case DataFormat.None
					' None reports the end at once, so a read loop stops after its first call.
					atEndP = True
					Return True
			End Select
			Return Nothing
		End Get
	End Property
End Class

Friend Class PSSerialize
    Inherits Serialization

    Friend textWriter As TextWriter
    ''' <summary>
    ''' Makes sure the header goes out only before the first XML object this instance writes.
    ''' </summary>
    Private firstCall As Boolean = True
    Private xmlSerializer As Object
    Private xmlWriter As System.Xml.XmlWriter

    Friend Sub New(ByVal dataFormatValue As DataFormat, ByVal streamName As String, ByVal output As TextWriter)
        MyBase.New(dataFormatValue, streamName)
        textWriter = output
        Select Case format
            Case DataFormat.XML
                Dim settings As New System.Xml.XmlWriterSettings
                settings.CheckCharacters = False
                xmlWriter = System.Xml.XmlWriter.Create(textWriter, settings)
            Case DataFormat.Text
        End Select
    End Sub

    Friend Sub [End]()
        Select Case format
            Case DataFormat.XML
                xmlSerializer.Done()
            Case DataFormat.Text
            Case DataFormat.None
        End Select
    End Sub

    Friend Sub Serialize(ByVal o As Object)
        Serialize(o, streamName)
    End Sub

    Friend Sub Serialize(ByVal o As Object, ByVal streamName As String)
        Select Case format
            Case DataFormat.XML
                If firstCall Then
                    firstCall = False
                    textWriter.WriteLine(Serialization.XmlCliTag)
                End If
                xmlSerializer.Serialize(o, streamName)
            Case DataFormat.Text
                ' No separator is written, so successive objects run together unless their strings
                ' contain line breaks.
                textWriter.Write(o.ToString())
            Case DataFormat.None
        End Select
    End Sub
End Class
End Namespace
