' Exposes the currently selected solution set entry to scripts and runs it, either locally or
' through Invoke-Command. Metadata properties read the TreeEntry in the Tag of
' GlobalVars._CurrentEntry, and several getters return a notice string when no entry is selected.
' Execute and ExecuteRemotely only enable one-shot timers; after 100 ms the Elapsed handlers hand
' the actual run to the main form's thread with Invoke. The remote option string and run-silent
' flag are fields shared by ExecuteRemotely and exrElapsed, so a second call before the timer
' fires replaces them.
Imports System.ComponentModel
Imports System.IO
Imports PSP.ClientTree
Imports PSP.Components.CodeExpansion.Database
Imports System.Data
Imports PSP.ClientObjects
Imports System.Security
Imports System.Security.Cryptography
Imports System.Management.Automation
Namespace ClientObjects

    Partial Friend Class PSPSolutionSetEntry
        ''' <summary>
        ''' One-shot timer behind Execute: enabled by Execute, it fires once after 100 ms because
        ''' AutoReset is off.
        ''' </summary>
        Dim timerex As New System.Timers.Timer(100)
        ''' <summary>
        ''' The same for ExecuteRemotely. Its handler reads sInvokeCommandOption and bRunSilent when
        ''' it fires, not when it was started.
        ''' </summary>
        Dim timerexr As New System.Timers.Timer(100)
        ''' <summary>
        ''' Filled by ExecuteRemotely and read by exrElapsed on a pool thread. It is reset to an
        ''' empty string at the start of each remote build.
        ''' </summary>
        Dim sInvokeCommandOption As String = ""
        Dim bRunSilent As Boolean
        ''' <summary>
        ''' Both timers start disabled with AutoReset off, and their Elapsed handlers are wired once
        ''' here, so enabling a timer is all that a run needs.
        ''' </summary>
        Sub New()
            timerex.Enabled = False
            timerex.AutoReset = False
            AddHandler timerex.Elapsed, AddressOf exElapsed
            timerexr.Enabled = False
            timerexr.AutoReset = False
            AddHandler timerexr.Elapsed, AddressOf exrElapsed
        End Sub
        ''' <summary>
        ''' Elapsed runs on a pool thread, so the node execution is handed to the main form with
        ''' Invoke. The timer does not reset itself, so there is one run per Execute call.
        ''' </summary>
        Private Sub exElapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
            'Run once only
            GlobalVars._mainapp.Invoke(New _ExecuteCurrentNode(AddressOf GlobalVars._CurrentSolutionSet.ExecuteCurrentNode), TreeViewSelector.InsertMode.ConsoleExecute)
            ' Leaves the timer off, so only a new Execute call starts another run.
            timerex.Enabled = False
        End Sub
        ''' <summary>
        ''' The remote twin of exElapsed: runs the node with the Invoke-Command options that
        ''' ExecuteRemotely built.
        ''' </summary>
        Private Sub exrElapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
            ' Passes whatever the last ExecuteRemotely call stored at the moment this handler
            ' runs.
            GlobalVars._mainapp.Invoke(New _ExecuteCurrentNodeRemote(AddressOf GlobalVars._CurrentSolutionSet.ExecuteRemoteCurrentNodeAPI), sInvokeCommandOption, bRunSilent)
            timerexr.Enabled = False
        End Sub
        <Description("Gets a property that represents the name of the Solution Set entry.")> _
       Public ReadOnly Property Name() As String
            Get
                ' Without a selected entry, this getter returns a notice string instead of
                ' throwing.
                If GlobalVars._CurrentEntry Is Nothing Then
                    Return "CurrentEntry is not set."
                End If
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                Return t.Name
            End Get
        End Property
        <Description("Gets or sets a property that represents the description of the Solution Set entry.")> _
Public Property Description() As String
            Get
                If GlobalVars._CurrentEntry Is Nothing Then
                    Return "CurrentEntry is not set."
                End If
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                Return t.Description
            End Get

            Set(ByVal value As String)
                ' Requires GlobalVars._CurrentEntry to be set. The changed TreeEntry is assigned
                ' back to Tag so the change is kept even if the cast yields a copy.
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                t.Description = value
                GlobalVars._CurrentEntry.Tag = t
            End Set
        End Property
        <Description("Gets or sets a property that represents the tags of the Solution Set entry.")> _
Public Property Tags() As String
            Get
                If GlobalVars._CurrentEntry Is Nothing Then
                    Return "CurrentEntry is not set."
                End If
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                Return t.Tags
            End Get
            Set(ByVal value As String)
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                t.Tags = value
                GlobalVars._CurrentEntry.Tag = t
            End Set
        End Property
        <Description("Gets a property that represents the version of the Solution Set entry.")> _
Public ReadOnly Property Version() As String
            Get
                If GlobalVars._CurrentEntry Is Nothing Then
                    Return "CurrentEntry is not set."
                End If
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                Return t.Version
            End Get
        End Property
        <Description("Gets a property that represents the creation date of the Solution Set entry.")> _
Public ReadOnly Property Created() As Date
            Get
                ' Requires a selected entry, since it reads Tag without checking
                ' GlobalVars._CurrentEntry first.
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                Return t.Created
            End Get
        End Property
        <Description("Gets a property that represents the modification date of the Solution Set entry.")> _
Public ReadOnly Property Modified() As Date
            Get
                If GlobalVars._CurrentEntry Is Nothing Then
                    Return "CurrentEntry is not set."
                End If
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                Return t.Modified
            End Get
        End Property
        <Description("Gets a property that represents the content of the Solution Set entry.")> _
Public ReadOnly Property Content() As String
            Get
                If GlobalVars._CurrentEntry Is Nothing Then
                    Return "CurrentEntry is not set."
                End If
                Dim t As TreeEntry = CType(GlobalVars._CurrentEntry.Tag, TreeEntry)
                Return t.Content
            End Get
        End Property
#Region "Solution Set Methods"
        <Description("Execute the selected Solution Set entry.")> _
Public Sub Execute()
            ' Returns at once. The entry runs about 100 ms later on the main form's thread in
            ' ConsoleExecute mode through exElapsed, so errors from the run do not reach this
            ' caller.
            timerex.Enabled = True
        End Sub

        ''' <summary>
        ''' Maps a stored authentication index to its -Authentication name; for example, 4 gives
        ''' Kerberos, and indexes outside 0 to 6 give an empty string. Index 0 is never emitted,
        ''' because ExecuteRemotely adds the switch only for values above 0.
        ''' </summary>
        Private Function authenticationString(ByVal aIndex As Integer) As String
            Dim t As String = ""
            Select Case aIndex
                Case 0 : t = "Default"
                Case 1 : t = "Basic"
                Case 2 : t = "Credssp"
                Case 3 : t = "Digest"
                Case 4 : t = "Kerberos"
                Case 5 : t = "Negotiate"
                Case 6 : t = "NegotiateWithImplicitCredential"
            End Select
            Return t
        End Function


        <Description("Execute remotely the selected Solution Set entry.")> _
Public Sub ExecuteRemotely(ByVal RemotingConfiguration As String, Optional ByVal ArgumentList As String = "", Optional ByVal RunSilent As Boolean = True)
            ' An empty configuration name throws at the end of the method. Otherwise a stored row
            ' whose Name equals this value must exist, or the method throws.
            If RemotingConfiguration <> "" Then
                bRunSilent = RunSilent
                Dim RemoteEntry As ClassRemoteEntry
                ' Loads the stored remoting configurations. An empty Remote table throws before
                ' any search.
                Dim ds As DataSet = GetRemoteDatabase()
                If ds.Tables("Remote").Rows.Count = 0 Then
                    Throw New System.Exception("No Remoting Configurations are configured.")
                End If

                RemoteEntry = New ClassRemoteEntry
                ' SelectIndex serves as a found flag: it stays -1 until a row matches, then
                ' becomes 0.
                RemoteEntry.SelectIndex = -1
                For Each drv As DataRow In ds.Tables("Remote").Rows
                    ' The name must match exactly; the first matching row wins and the loop stops.
                    If RemotingConfiguration = drv.Item("Name") Then
                        RemoteEntry.SetupName = CType(drv.Item("Name"), String)
                        RemoteEntry.Computers = CType(drv.Item("Computers"), String)
                        RemoteEntry.Username = CType(drv.Item("Username"), String)
                        RemoteEntry.Password = CType(drv.Item("Password"), String)
                        RemoteEntry.Authentication = CType(drv.Item("Authentication"), Integer)
                        RemoteEntry.Port = CType(drv.Item("Port"), String)
                        RemoteEntry.ThrottleLimit = CType(drv.Item("ThrottleLimit"), String)
                        RemoteEntry.UseSSL = CType(drv.Item("UseSSL"), Boolean)
                        RemoteEntry.Hidecomputername = CType(drv.Item("Hidecomputername"), Boolean)
                        RemoteEntry.SelectIndex = 0
                        Exit For
                    End If
                Next
                If RemoteEntry.SelectIndex = -1 Then
                    Throw New System.Exception("No Remoting Configurations were found.")
                End If

                'First: Check if computer name is not null
                Dim m_comp As String
                Dim m_Username As String
                Dim m_AuthenticationType As String
                ' Option order: ComputerName, ArgumentList, Port, ThrottleLimit, UseSSL,
                ' HideComputerName, Authentication, then Credential, each padded with spaces.
                ' Example: computers srv1, port 5986, UseSSL on and index 4 give "Invoke-Command
                ' -ComputerName srv1  -Port 5986  -UseSSL  -Authentication Kerberos", followed by
                ' the credential part.
                sInvokeCommandOption = ""
                m_comp = RemoteEntry.Computers
                m_Username = RemoteEntry.Username
                m_AuthenticationType = authenticationString(RemoteEntry.Authentication)
                sInvokeCommandOption = "Invoke-Command "
                If m_comp.Trim.Length > 0 Then
                    sInvokeCommandOption = sInvokeCommandOption & " -ComputerName " & m_comp & " "
                End If
                ' ArgumentList is inserted as given, so the caller must already write it as
                ' PowerShell expects, for example as a comma-separated list.
                If ArgumentList.Trim.Length > 0 Then
                    sInvokeCommandOption = sInvokeCommandOption & " -ArgumentList " & ArgumentList & " "
                End If
                If RemoteEntry.Port.Trim.Length > 0 Then
                    sInvokeCommandOption = sInvokeCommandOption & " -Port " & RemoteEntry.Port & " "
                End If
                If RemoteEntry.ThrottleLimit.Trim.Length > 0 Then
                    sInvokeCommandOption = sInvokeCommandOption & " -ThrottleLimit " & RemoteEntry.ThrottleLimit & " "
                End If
                If RemoteEntry.UseSSL Then
                    sInvokeCommandOption = sInvokeCommandOption & " -UseSSL "
                End If
                If RemoteEntry.Hidecomputername Then
                    sInvokeCommandOption = sInvokeCommandOption & " -HideComputerName "
                End If
                If RemoteEntry.Authentication > 0 Then
                    sInvokeCommandOption = sInvokeCommandOption & " -Authentication " & m_AuthenticationType & " "
                End If
                ' Credential choice: <CurrentUser> adds nothing, so Invoke-Command uses the
                ' current identity. A user name without a stored password adds -Credential with
                ' that name, and PowerShell prompts for the password. With a password, a
                ' PSCredential is stored in GlobalVars.storeCredential and the command refers to
                ' $psplus.PSCredential. An empty user name adds -Credential(Get-Credential), which
                ' prompts for both.
                If m_Username.Trim.Length > 0 Then
                    If m_Username.Trim = "<CurrentUser>" Then
                    Else
                        If RemoteEntry.Password.Trim.Length = 0 Then
                            ' Cleared so that a credential built for an earlier configuration is
                            ' not left in place.
                            GlobalVars.storeCredential = Nothing
                            sInvokeCommandOption = sInvokeCommandOption & " -Credential " & m_Username.Trim & " "
                        Else
                            ' The password is copied char by char into a SecureString, and each
                            ' char in the builder is overwritten with a zero char as it is copied.
                            Dim sbPass As New Text.StringBuilder(RemoteEntry.Password.Trim, 256)
                            Dim aSecString As New System.Security.SecureString()
                            Dim ux As Integer = 0
                            While ux < sbPass.Length
                                aSecString.AppendChar(sbPass.Chars(ux))
                                sbPass(ux) = ChrW(0)
                                ux += 1
                            End While
                            GlobalVars.storeCredential = New PSCredential(RemoteEntry.Username.Trim, aSecString)
                            sInvokeCommandOption = sInvokeCommandOption & " -Credential $psplus.PSCredential "
                        End If
                    End If
                Else
                    sInvokeCommandOption = sInvokeCommandOption & " -Credential(Get-Credential) "
                    GlobalVars.storeCredential = Nothing
                End If
                ' The run is scheduled only after every check has passed, so any throw above
                ' leaves the timer off.
                timerexr.Enabled = True

            Else
                Throw New System.Exception("Invalid argument. Please specify a Remoting Configuration.")

            End If


        End Sub
        <Description("Change the selected Solution Set entry to a linked file.")> _
       Public Sub ChangeToLinked()
            ' Invoke runs ExbedEntry on the main form's thread and blocks until it finishes.
            ' EmbedInLibrary below does the same with EmbedEntry.
            GlobalVars._mainapp.Invoke(New _InvokeCall(AddressOf GlobalVars._CurrentSolutionSet.ExbedEntry))
        End Sub
        <Description("Change the selected Solution Set entry to an embedded entry.")> _
Public Sub EmbedInLibrary()
            GlobalVars._mainapp.Invoke(New _InvokeCall(AddressOf GlobalVars._CurrentSolutionSet.EmbedEntry))
        End Sub
#End Region

        Public Delegate Sub _ButtonEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Delegate Function _Email(ByVal recepient As String, ByVal subject As String, ByVal body As String) As Boolean
        Public Delegate Sub _InvokeCall()

        ''' <summary>
        ''' Signature of ExecuteCurrentNode as exElapsed calls it.
        ''' </summary>
        Public Delegate Sub _ExecuteCurrentNode(ByVal mode As TreeViewSelector.InsertMode)
        Public Delegate Sub _SetSelectedEntry(ByVal _TreeView As System.Windows.Forms.TreeView, ByVal nodeFullPath As String)
        Public Delegate Sub _InvokeCall1(ByVal name As String)
        ''' <summary>
        ''' Signature of ExecuteRemoteCurrentNodeAPI: the option string first, then the run-silent
        ''' flag.
        ''' </summary>
        Public Delegate Sub _ExecuteCurrentNodeRemote(ByVal sInvokeCommandOption As String, ByVal bRunSilent As Boolean)

        Public Delegate Sub _InvokeCallB(ByVal prompt As Boolean)

    End Class
End Namespace
