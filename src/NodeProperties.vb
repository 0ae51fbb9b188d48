' Holds the editable settings of one tree node so a property grid can show them, with every
' property grouped under "Node Setup". The setters normalize input before storing it in the
' backing fields: they trim whitespace, reject a blank name and wrap the property value in square
' brackets. Description and Script open the multiline string editor when edited. The getters
' return the stored fields unchanged, so the normalization happens only once, on assignment.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

<Description("Node Properties") _
, DefaultProperty("Title")> _
Public Class NodeProperties

    ''' <summary>
    ''' The string fields start as "", so their getters return "" rather than Nothing before any
    ''' assignment; _image has no initializer and stays Nothing until it is set.
    ''' </summary>
    Private _name As String = ""
    Private _guid As String = ""
    Private _description As String = ""
    Private _script As String = ""
    Private _property As String = ""
    Private _image As Image

    <Browsable(True)> _
    <Bindable(False)> _
    <DesignOnly(False)> _
    <[ReadOnly](False)> _
    <DefaultValue("")> _
    <Category("Node Setup")> _
    <Description("Name")> _
    Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            ' Nothing equals "" in VB, so a null name is rejected too. The check also runs on
            ' the trimmed value.
            If Value <> "" AndAlso Value.Trim <> "" Then
                Me._name = Value.Trim
            Else
                ' Because the setter throws before assigning, the previous name stays in place.
                Throw New ArgumentException("Value can not be blank")
            End If
        End Set
    End Property

    ''' <summary>
    ''' ReadOnly(True) stops edits in the grid only, and code can still assign the GUID through the
    ''' setter.
    ''' </summary>
    <Browsable(True) _
    , Bindable(False) _
    , Category("Node Setup") _
    , DefaultValue("") _
    , DesignOnly(False) _
    , [ReadOnly](True) _
    , Description("Unique identifier for the Folder")> _
    Property GUID() As String
        Get
            Return _guid
        End Get
        Set(ByVal Value As String)
            ' Unlike Name, an empty or all-whitespace GUID is accepted and stored as "".
            Me._guid = Value.Trim
        End Set
    End Property

    <Browsable(True) _
    , Bindable(False) _
    , Category("Node Setup") _
    , DefaultValue("") _
    , DesignOnly(False) _
    , [ReadOnly](False) _
    , Description("Description of folder.") _
    , Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
    Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            Me._description = Value.Trim
        End Set
    End Property

    <Browsable(True) _
    , Bindable(False) _
    , Category("Node Setup") _
    , DefaultValue("") _
    , DesignOnly(False) _
    , [ReadOnly](False) _
    , Description("This script will run when this folder is expanded or refreshed.") _
    , Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
    Property Script() As String
        Get
            Return _script
        End Get
        Set(ByVal Value As String)
            ' The script is stored exactly as given, without trimming, so its surrounding
            ' whitespace and line breaks are kept.
            Me._script = Value
        End Set
    End Property

    <Browsable(True) _
    , Bindable(False) _
    , Category("Node Setup") _
    , DefaultValue("") _
    , DesignOnly(False) _
    , [ReadOnly](False) _
    , Description("Property")> _
    Property [Property]() As String
        Get
            Return _property
        End Get
        Set(ByVal Value As String)
            ' Each missing bracket is added on its own: " abc " becomes "[abc]", "[abc" becomes
            ' "[abc]", and "abc]" becomes "[abc]".
            Dim nValue As String = Value.Trim
            ' Blank input skips the bracketing, so a cleared property is stored as "" rather than
            ' "[]".
            If nValue <> "" Then
                If Not nValue.StartsWith("[") Then
                    nValue = "[" & nValue
                End If
                If Not nValue.EndsWith("]") Then
                    nValue = nValue & "]"
                End If
            End If
            _property = nValue
        End Set
    End Property


    <Browsable(True) _
    , Bindable(False) _
    , Category("Node Setup") _
    , DefaultValue("") _
    , DesignOnly(False) _
    , [ReadOnly](False) _
    , Description("Image") _
    > Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal Value As Image)
            Me._image = Value

        End Set
    End Property

End Class
