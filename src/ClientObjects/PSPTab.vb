' Describes the document tab held in GlobalVars._CurrentTab for scripts. Three fixed tabs are
' recognised by control name: start page, web page and console. Any other tab is assumed to host
' an editor as its panel's first child control. File name, saved state, type, and the format and
' tab-to-space commands all go through that editor's SyntaxEditorMain document. The constructor
' creates one PSPEditor and exposes it through the Editor field.
Imports System.ComponentModel
Imports PSP.ClientObjects
Namespace ClientObjects

    Friend Class PSPTab
        <Description("Gets a property that represents the display name of the selected tab.")> _
        Public ReadOnly Property DisplayName() As String
            Get
                Return GlobalVars._CurrentTab.Text
            End Get
        End Property
        <Description("Gets a property that represents the full path of the file in the selected tab.")> _
Public ReadOnly Property FullPath() As String
            Get
                ' The fixed tabs map to fixed names. For an editor tab, the result is the
                ' document's file name, or an empty string for a document that has never been
                ' saved.
                If GlobalVars._CurrentTab.Name = "DockContainerItemGettingStarted" Then
                    FullPath = "StartPage"
                ElseIf GlobalVars._CurrentTab.Name = "DockContainerItemWeb" Then
                    FullPath = "WebPage"
                ElseIf GlobalVars._CurrentTab.Name = "DockContainerItemConsole" Then
                    FullPath = "Console"
                Else
                    'TabControlPanel --> Panel --> UserControlEditorBase
                    Dim t As System.Windows.Forms.Panel = GlobalVars._CurrentTab.Control
                    ' Assumes the editor is the panel's first child; a tab laid out differently
                    ' fails this conversion.
                    Dim SyntaxPanel As UserControlEditorBase = t.Controls(0)
                    Dim CurrentFile As String = ""
                    If SyntaxPanel.SyntaxEditorMain.Document.Filename <> "" Then
                        CurrentFile = SyntaxPanel.SyntaxEditorMain.Document.Filename
                    End If

                    FullPath = CurrentFile
                End If
            End Get
        End Property
        <Description("Gets a property that represents if the tab is saved.")> _
Public ReadOnly Property IsSaved() As Boolean
            Get
                ' Fixed tabs have nothing to save, so they report saved. Editor tabs report the
                ' inverse of the document's Modified flag.
                If GlobalVars._CurrentTab.Name = "DockContainerItemGettingStarted" Then
                    IsSaved = True
                ElseIf GlobalVars._CurrentTab.Name = "DockContainerItemWeb" Then
                    IsSaved = True
                ElseIf GlobalVars._CurrentTab.Name = "DockContainerItemConsole" Then
                    IsSaved = True
                Else
                    Dim t As System.Windows.Forms.Panel = GlobalVars._CurrentTab.Control
                    Dim SyntaxPanel As UserControlEditorBase = t.Controls(0)
                    IsSaved = Not SyntaxPanel.SyntaxEditorMain.Document.Modified
                End If
            End Get
        End Property
        <Description("Gets a property that represents if tab is untitled.")> _
Public ReadOnly Property IsUntitled() As Boolean
            Get
                ' Decided by the caption alone: any caption starting with Untitled counts,
                ' whatever the tab holds.
                Return GlobalVars._CurrentTab.Text.StartsWith("Untitled")
            End Get
        End Property
        <Description("Gets a property that represents the tab type.")> _
Public ReadOnly Property Type() As String
            Get
                ' Possible results: StartPage, WebPage and Console for the fixed tabs. For editor
                ' tabs: EmbededLibraryEntry when CheckQuickClick accepts the editor, File for
                ' other named documents, and Unknown when the document has no file name.
                If GlobalVars._CurrentTab.Name = "DockContainerItemGettingStarted" Then
                    Type = "StartPage"
                ElseIf GlobalVars._CurrentTab.Name = "DockContainerItemWeb" Then
                    Type = "WebPage"
                ElseIf GlobalVars._CurrentTab.Name = "DockContainerItemConsole" Then
                    Type = "Console"
                Else
                    Dim t As System.Windows.Forms.Panel = GlobalVars._CurrentTab.Control
                    Dim SyntaxPanel As UserControlEditorBase = t.Controls(0)
                    If SyntaxPanel.SyntaxEditorMain.Document.Filename <> "" Then
                        If GlobalData.CheckQuickClick(SyntaxPanel.SyntaxEditorMain) Then
                            Type = "EmbededLibraryEntry"
                        Else
                            Type = "File"
                        End If
                    Else
                        Type = "Unknown"
                    End If
                End If
            End Get
        End Property
        <Description("Format the document in the current tab.")> _
Public Sub FormatDocument()
            ' Needs an editor tab with the same layout that FullPath assumes; there is no check
            ' for the fixed tabs here.
            Dim t As System.Windows.Forms.Panel = GlobalVars._CurrentTab.Control
            Dim SyntaxPanel As UserControlEditorBase = t.Controls(0)

            SyntaxPanel.FormatDocument()
        End Sub
        <Description("Convert tabs to spaces in the current tab.")> _
Public Sub ConvertTabToSpace()
            Dim t As System.Windows.Forms.Panel = GlobalVars._CurrentTab.Control
            Dim SyntaxPanel As UserControlEditorBase = t.Controls(0)

            SyntaxPanel.TabtoSpace()
        End Sub

        <Description("Contains properties and methods for managing the PowerShell Plus Code Editor.")> _
        Public Editor As PSPEditor
        Public Delegate Sub _Save()
        Public Delegate Sub _SaveAs(ByVal path As String)

        Public Sub New()
            Editor = New PSPEditor()
        End Sub
    End Class
End Namespace
