' Holds the fields behind a general options dialog form, one per on-screen item: proxy server
' settings, editor display and editing options, a templates reset, a source control tab with a
' provider list, file encoding, cross-script debugging, reopening previously opened documents and
' cache evaluation. Each control field is declared WithEvents, so any Handles clause on it is
' bound automatically to whatever control the field currently holds. The three plain fields at the
' end carry state that does not appear on screen.
#Region " Imports "

Imports System
Imports System.Windows.Forms
Imports PowerShellPlus.LibraryData
Imports TracerX
Imports PSP.MainApp
Imports PowerShellPlus

#End Region


<DoNotObfuscate()> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class dlgGeneralOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a different control to one detaches
    ''' Handles-bound handlers from the old control and attaches them to the new one, so swapping
    ''' instances keeps event wiring intact.
    ''' </summary>
    Friend WithEvents OptionResources1 As PSP.MainApp.Form.optionResources
    Friend WithEvents LabelItem15 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ItemContainer1 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents CheckBoxUseProxyServer As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    ''' <summary>
    ''' The proxy address, port, user and password are all free-text items, so the port reaches code
    ''' as a string and must be parsed before it is used as a number.
    ''' </summary>
    Friend WithEvents TextBoxProxyAddress As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents TextBoxProxyPort As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents TextBoxProxyUser As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents TextBoxProxyPassword As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ItemContainerStartupView As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents checkUseLineNumbering As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents checkUseWordWrap As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents checkShowWhitespace As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents checkShowLineEnds As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents ItemContainerStartView2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents checkAutoCaseCorrect As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents checkConvertTabsToSpaces As DevComponents.DotNetBar.CheckBoxItem
    ''' <summary>
    ''' Tab size is likewise entered as text; reading it as an integer needs conversion that copes
    ''' with blank or non-numeric input.
    ''' </summary>
    Friend WithEvents TextTabSize As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents LabelItem33 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ButtonChangeFont As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer3 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents LabelItem18 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents LabelItem38 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents CheckBoxItem3 As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents CheckBoxItem10 As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents ButtonItemResetTemplates As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents checkShowWhitetabs As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents CheckUseTemplates As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents ButtonItemSourceControl As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents TabItemSCC As DevComponents.DotNetBar.TabItem
    Friend WithEvents ItemPanel3 As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents PanelEx9 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ControlContainerItem11 As DevComponents.DotNetBar.ControlContainerItem
    Friend WithEvents LabelItem7 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ComboBoxItemSCCList As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents ItemContainer4 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer14 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents LabelItem42 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents optCrossScriptDebuging As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents LabelEncoding As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ComboBoxEncoding As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents optOpenPreviouslyOpenedDocs As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents ItemContainer5 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents optEvaluateCacheData As DevComponents.DotNetBar.CheckBoxItem

    ''' <summary>
    ''' Has no initializer, so it is 0 until something assigns it.
    ''' </summary>
    Private currentScenarios As Integer
    ''' <summary>
    ''' Starts as Nothing; any member access through it before it is assigned throws a
    ''' NullReferenceException.
    ''' </summary>
    Friend Mainform As PSPlusApp

    ''' <summary>
    ''' Public and uninitialized, so it reads False until set.
    ''' </summary>
    Public bSetHandler As Boolean

End Class
