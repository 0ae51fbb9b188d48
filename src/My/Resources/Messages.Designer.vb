Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Messages
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("PSP.Messages", GetType(Messages).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property Context1() As String
            Get
                Return ResourceManager.GetString("Context1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Context2() As String
            Get
                Return ResourceManager.GetString("Context2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property debugError1() As String
            Get
                Return ResourceManager.GetString("debugError1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property debugError2() As String
            Get
                Return ResourceManager.GetString("debugError2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property debugStatus1() As String
            Get
                Return ResourceManager.GetString("debugStatus1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property debugStatus2() As String
            Get
                Return ResourceManager.GetString("debugStatus2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property debugStatus3() As String
            Get
                Return ResourceManager.GetString("debugStatus3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property debugStatus4() As String
            Get
                Return ResourceManager.GetString("debugStatus4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errLoadConsole() As String
            Get
                Return ResourceManager.GetString("errLoadConsole", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errLoadConsoleDetail() As String
            Get
                Return ResourceManager.GetString("errLoadConsoleDetail", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fileview1() As String
            Get
                Return ResourceManager.GetString("fileview1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fileview2() As String
            Get
                Return ResourceManager.GetString("fileview2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fileview3() As String
            Get
                Return ResourceManager.GetString("fileview3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FilterOpenDialogHTML() As String
            Get
                Return ResourceManager.GetString("FilterOpenDialogHTML", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FilterOpenDialogText() As String
            Get
                Return ResourceManager.GetString("FilterOpenDialogText", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv1() As String
            Get
                Return ResourceManager.GetString("fv1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv10() As String
            Get
                Return ResourceManager.GetString("fv10", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv11() As String
            Get
                Return ResourceManager.GetString("fv11", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv12() As String
            Get
                Return ResourceManager.GetString("fv12", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv2() As String
            Get
                Return ResourceManager.GetString("fv2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv3() As String
            Get
                Return ResourceManager.GetString("fv3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv4() As String
            Get
                Return ResourceManager.GetString("fv4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv5() As String
            Get
                Return ResourceManager.GetString("fv5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv6() As String
            Get
                Return ResourceManager.GetString("fv6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv7() As String
            Get
                Return ResourceManager.GetString("fv7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv8() As String
            Get
                Return ResourceManager.GetString("fv8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property fv9() As String
            Get
                Return ResourceManager.GetString("fv9", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property licInfo14() As String
            Get
                Return ResourceManager.GetString("licInfo14", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property licInfo2() As String
            Get
                Return ResourceManager.GetString("licInfo2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LineContainsError() As String
            Get
                Return ResourceManager.GetString("LineContainsError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadMsg() As String
            Get
                Return ResourceManager.GetString("LoadMsg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LoadMsg2() As String
            Get
                Return ResourceManager.GetString("LoadMsg2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property loadmsg3() As String
            Get
                Return ResourceManager.GetString("loadmsg3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property prefDEBUG() As String
            Get
                Return ResourceManager.GetString("prefDEBUG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property prefVERBOSE() As String
            Get
                Return ResourceManager.GetString("prefVERBOSE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property prefWARNING() As String
            Get
                Return ResourceManager.GetString("prefWARNING", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Splash1() As String
            Get
                Return ResourceManager.GetString("Splash1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Splash2() As String
            Get
                Return ResourceManager.GetString("Splash2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Splash3() As String
            Get
                Return ResourceManager.GetString("Splash3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtCheckForUpdate() As String
            Get
                Return ResourceManager.GetString("txtCheckForUpdate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtConfirmDeleteProfile() As String
            Get
                Return ResourceManager.GetString("TxtConfirmDeleteProfile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtCreate() As String
            Get
                Return ResourceManager.GetString("txtCreate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtDialogSaveLogFile() As String
            Get
                Return ResourceManager.GetString("TxtDialogSaveLogFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtEditor1() As String
            Get
                Return ResourceManager.GetString("txtEditor1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtEditorOFF() As String
            Get
                Return ResourceManager.GetString("txtEditorOFF", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtEditorON() As String
            Get
                Return ResourceManager.GetString("txtEditorON", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtExpiresAt() As String
            Get
                Return ResourceManager.GetString("txtExpiresAt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtHostClosed1() As String
            Get
                Return ResourceManager.GetString("TxtHostClosed1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtHostClosed2() As String
            Get
                Return ResourceManager.GetString("TxtHostClosed2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtHostClosed3() As String
            Get
                Return ResourceManager.GetString("TxtHostClosed3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtNoData() As String
            Get
                Return ResourceManager.GetString("TxtNoData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtNoPipelineData() As String
            Get
                Return ResourceManager.GetString("TxtNoPipelineData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtPrint1() As String
            Get
                Return ResourceManager.GetString("txtPrint1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtProfileUACDelete() As String
            Get
                Return ResourceManager.GetString("txtProfileUACDelete", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtProfileUACHead() As String
            Get
                Return ResourceManager.GetString("txtProfileUACHead", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtProfileUACOK() As String
            Get
                Return ResourceManager.GetString("txtProfileUACOK", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtReady() As String
            Get
                Return ResourceManager.GetString("txtReady", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtSplashExecute() As String
            Get
                Return ResourceManager.GetString("TxtSplashExecute", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtSplashSkip() As String
            Get
                Return ResourceManager.GetString("TxtSplashSkip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtTrial1() As String
            Get
                Return ResourceManager.GetString("txtTrial1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtTrial2() As String
            Get
                Return ResourceManager.GetString("txtTrial2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtTrial3() As String
            Get
                Return ResourceManager.GetString("txtTrial3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtTrial4() As String
            Get
                Return ResourceManager.GetString("txtTrial4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property txtUnableDelete() As String
            Get
                Return ResourceManager.GetString("txtUnableDelete", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtUnableDeleteProfile() As String
            Get
                Return ResourceManager.GetString("TxtUnableDeleteProfile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtUnableDeleteProfile2() As String
            Get
                Return ResourceManager.GetString("TxtUnableDeleteProfile2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtUnableLoadDesign() As String
            Get
                Return ResourceManager.GetString("TxtUnableLoadDesign", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtUnableSave() As String
            Get
                Return ResourceManager.GetString("TxtUnableSave", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TxtUnnamed() As String
            Get
                Return ResourceManager.GetString("TxtUnnamed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Untitled() As String
            Get
                Return ResourceManager.GetString("Untitled", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Untitledtxt() As String
            Get
                Return ResourceManager.GetString("Untitledtxt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Untitledtxt2() As String
            Get
                Return ResourceManager.GetString("Untitledtxt2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Untitledtxt3() As String
            Get
                Return ResourceManager.GetString("Untitledtxt3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property URLBuyLicense() As String
            Get
                Return ResourceManager.GetString("URLBuyLicense", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property VistaOnly() As String
            Get
                Return ResourceManager.GetString("VistaOnly", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
