Imports System.ComponentModel
Imports System.Globalization

Namespace MainApp.Form
''' <summary>
''' Shows a Version4 in the property grid as "Major.Minor.Build.Private", expandable into its four
''' parts, and parses typed text back through the Version4 constructor.
''' </summary>
Public Class Version4Converter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' Declaring String as a source lets the property grid accept text typed into the value cell.
    ''' </summary>
    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        ' Parsing is left to the Version4 constructor, so any exception it throws on malformed
        ' text reaches the caller.
        If TypeOf value Is String Then Return New Version4(CStr(value))
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        ' Other destination types and values that are not a Version4 fall to
        ' ExpandableObjectConverter, which also supplies the expandable child properties.
        If destinationType Is GetType(String) AndAlso TypeOf value Is Version4 Then
            Dim v As Version4 = CType(value, Version4)
            Return v.Major & "." & v.Minor & "." & v.Build & "." & v.Private
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class

''' <summary>
''' Same as Version4Converter for the two-part Version2, shown as "Major.Minor".
''' </summary>
Public Class Version2Converter
    Inherits ExpandableObjectConverter

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then Return True
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        ' Text goes to the Version2 constructor as typed, with no trimming here.
        If TypeOf value Is String Then Return New Version2(CStr(value))
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(String) AndAlso TypeOf value Is Version2 Then
            Dim v As Version2 = CType(value, Version2)
            ' With Major 3 and Minor 10 the result is "3.10", with no padding of either part.
            Return v.Major & "." & v.Minor
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
End Namespace
