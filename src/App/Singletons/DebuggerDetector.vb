Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.Versioning
Imports System.Security.Permissions

Namespace App.Singletons
''' <summary>
''' Groups native checks that report whether a debugger is attached to this process.
''' ThrowIfDebuggerAttached turns a positive result into an exception.
''' </summary>
Friend NotInheritable Class DebuggerDetector
    Public Sub New()
    End Sub

    Friend Delegate Function EnumWindowsProc(ByVal wnd As IntPtr, ByVal lParam As IntPtr) As Integer

#Region "P/Invoke (User32)"

    <DllImport("user32.dll", EntryPoint:="GetClassName", CharSet:=CharSet.Auto)>
    Friend Shared Function GetClassName(ByVal hwnd As IntPtr,
                                        ByVal sb As StringBuilder,
                                        ByVal nMaxCount As Integer) As Integer
    End Function

#End Region

#Region "P/Invoke (Kernel32)"

    <DllImport("kernel32.dll", EntryPoint:="SetLastError", ExactSpelling:=True)>
    Friend Shared Sub SetLastError(ByVal dwErrorCode As UInteger)

    End Sub

    <DllImport("kernel32.dll", EntryPoint:="CloseHandle", ExactSpelling:=True)>
    Friend Shared Function CloseHandle(ByVal hObject As IntPtr) As Integer

    End Function

    <DllImport("kernel32.dll", EntryPoint:="OpenProcess", ExactSpelling:=True)>
    Friend Shared Function OpenProcess(ByVal dwDesiredAccess As UInteger,
                                       ByVal bInheritHandle As Integer,
                                       ByVal dwProcessId As UInteger) As IntPtr
    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetCurrentProcessId", ExactSpelling:=True)>
    Friend Shared Function GetCurrentProcessId() As UInteger

    End Function

    <DllImport("kernel32.dll",
               EntryPoint:="LoadLibrary",
               CharSet:=CharSet.Auto,
               SetLastError:=True)>
    Friend Shared Function LoadLibrary(ByVal lpFileName As String) As IntPtr

    End Function

    ''' <summary>
    ''' These imports all bind the same GetProcAddress export, each with a different delegate return
    ''' type, so the returned function pointer is marshalled straight into a callable delegate. A
    ''' null pointer yields Nothing.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetProcAddress", ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Friend Shared Function GetProcAddressQueryProcessInfo(ByVal hModule As IntPtr, ByVal procName As String) As QueryInformationProcessDelegate

    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetProcAddress", ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Friend Shared Function GetProcAddressQueryDebugPort(ByVal hModule As IntPtr, ByVal procName As String) As QueryDebugPortDelegate

    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetProcAddress", ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Friend Shared Function GetProcAddressCheckRemoteDebugger(ByVal hModule As IntPtr, ByVal procName As String) As CheckRemoteDebuggerPresentDelegate

    End Function


    <DllImport("kernel32.dll", EntryPoint:="GetProcAddress", ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Friend Shared Function GetProcAddressIsDebuggerPresent(ByVal hModule As IntPtr, ByVal procName As String) As IsDebuggerPresentDelegate

    End Function


    <DllImport("kernel32.dll", EntryPoint:="GetProcAddress", ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Friend Shared Function GetProcAddressOutputDebugString(ByVal hModule As IntPtr, ByVal procName As String) As OutputDebugStringDelegate

    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetProcAddress", ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Friend Shared Function GetProcAddressEnumWindows(ByVal hModule As IntPtr, ByVal procName As String) As EnumWindowsDelegate

    End Function

#End Region

    ''' <summary>
    ''' Sequential layout of six pointer-sized fields that the native callee fills in place; the
    ''' field order must not change.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Friend NotInheritable Class ProcessBasicInformation
        Friend ExitStatus As IntPtr
        Friend PebBaseAddress As IntPtr
        Friend AffinityMask As IntPtr
        Friend BasePriority As IntPtr
        Friend UniqueProcessId As IntPtr
        Friend InheritedFromUniqueProcessId As IntPtr
    End Class

    ''' <summary>
    ''' PROCESS_QUERY_INFORMATION access right, which is what the handle opened below is requested
    ''' with.
    ''' </summary>
    Friend Const ProcessQueryInformation As UInteger = &H400
    Friend Const ProcessDuplicateHandle As UInteger = &H40
    Friend Const InheritHandleFalse As Integer = 0

    Friend Delegate Function QueryInformationProcessDelegate(ByVal ProcessHandle As IntPtr,
                                                             ByVal ProcessInformationClass As Integer,
                                                             ByVal ProcessInformation As ProcessBasicInformation,
                                                             ByVal ProcessInformationLength As UInteger,
                                                             <Out()> ByRef ReturnLength As UInteger) As Integer

    Friend Delegate Function QueryDebugPortDelegate(ByVal ProcessHandle As IntPtr,
                                                    ByVal ProcessInformationClass As Integer,
                                                    <Out()> ByRef debugPort As UInteger,
                                                    ByVal ProcessInformationLength As UInteger,
                                                    <Out()> ByRef ReturnLength As UInteger) As Integer

    Friend Delegate Function EnumWindowsDelegate(ByVal lpEnumFunc As EnumWindowsProc,
                                                 ByVal lParam As IntPtr) As Integer

    Friend Delegate Function IsDebuggerPresentDelegate() As Integer

    Friend Delegate Function CheckRemoteDebuggerPresentDelegate(ByVal hProcess As IntPtr,
                                                                ByRef pbDebuggerPresent As Integer) As Integer

    Friend Delegate Sub OutputDebugStringDelegate(<MarshalAs(UnmanagedType.LPStr)> ByVal lpOutputString As String)

#Region "AntiDebugger"

    ''' <summary>
    ''' Written only by EnumWindowsCallBack, and reset before each enumeration because the callback
    ''' only ever sets it.
    ''' </summary>
    Private Shared isClrDebuggerPresent As Boolean

    ''' <summary>
    ''' Returning 0 stops EnumWindows at the first window whose class name matches, ignoring case;
    ''' returning 1 continues the enumeration.
    ''' </summary>
    Private Shared Function EnumWindowsCallBack(ByVal hwnd As IntPtr,
                                                ByVal lst As IntPtr) As Integer
        Dim classNames As String() = New String() {StringTable.ReadString(20158)}
        Dim className As String = GetWindowClassName(hwnd)

        For Each cn As String In classNames
            If String.Compare(className, cn, True) = 0 Then
                isClrDebuggerPresent = True
                Return 0
            End If

        Next

        Return 1
    End Function

    Friend Shared Function GetWindowClassName(ByVal hWnd As IntPtr) As String
        ' 256-character buffer: longer class names are truncated, and a failed GetClassName leaves
        ' the builder empty, so the result is "".
        Dim sb As New StringBuilder(256)
        GetClassName(hWnd, sb, sb.Capacity)
        Return sb.ToString()
    End Function

    Friend Shared Sub ThrowIfDebuggerAttached()
        If IsDebuggerAttached() Then
            Dim lasterror As String = StringTable.ReadString(20173)
            Throw New SystemException(String.Format(StringTable.ReadString(20190), lasterror))
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and each one returns True as soon as it detects something. Any
    ''' exception escaping the outer block is swallowed, and the result is then False.
    ''' </summary>
    Friend Shared Function IsDebuggerAttached() As Boolean
        Try
            ' A Mono runtime is also reported as True, so none of the later checks run there.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                Return True
            End If

            Dim moduleHandle As IntPtr = LoadLibrary(StringTable.ReadString(20309))
            Dim debuggerPresent As IsDebuggerPresentDelegate = GetProcAddressIsDebuggerPresent(moduleHandle, StringTable.ReadString(20334))

            ' Nothing means the export could not be resolved; that check is skipped rather than
            ' failing.
            If debuggerPresent IsNot Nothing Then

                ' Execute the Delegate...
                If debuggerPresent() <> 0 Then
                    Return True
                End If
            End If

            Dim currentProcess As UInteger = GetCurrentProcessId()
            Dim currentProcessHandle As IntPtr = OpenProcess(ProcessQueryInformation,
                                                             InheritHandleFalse,
                                                             currentProcess)

            Dim remoteDebuggerNow As CheckRemoteDebuggerPresentDelegate
            Dim isRemoteDebuggerPresent As Integer

            ' OpenProcess returns zero on failure, and the remote check is then skipped. The
            ' Finally block closes the handle even when the check returns True.
            If currentProcessHandle <> IntPtr.Zero Then
                Try
                    remoteDebuggerNow = GetProcAddressCheckRemoteDebugger(moduleHandle, StringTable.ReadString(20369))

                    If remoteDebuggerNow IsNot Nothing Then
                        isRemoteDebuggerPresent = 0

                        ' Execute the Delegate...
                        If remoteDebuggerNow(currentProcessHandle, isRemoteDebuggerPresent) <> 0 AndAlso isRemoteDebuggerPresent <> 0 Then
                            Return True
                        End If
                    End If
                Finally
                    ' Close the handle to the current process...
                    CloseHandle(currentProcessHandle)
                End Try
            End If

            ' A managed exception raised while closing this handle counts as detection.
            Dim closeHandleFailed As Boolean = False
            Try
                CloseHandle(New IntPtr(EmbeddedBytes.ReadInt(6388)))
            Catch
                closeHandleFailed = True
            End Try

            If closeHandleFailed Then
                Return True
            End If

            Dim userModuleHandle As IntPtr
            Dim enumWin As EnumWindowsDelegate
            ' Failures in the window scan are swallowed here, so they cannot turn into a positive
            ' result.
            Try
                userModuleHandle = LoadLibrary(StringTable.ReadString(20422))
                enumWin = GetProcAddressEnumWindows(userModuleHandle, StringTable.ReadString(20443))

                If enumWin IsNot Nothing Then
                    isClrDebuggerPresent = False
                    enumWin(New EnumWindowsProc(AddressOf EnumWindowsCallBack), IntPtr.Zero)

                    If isClrDebuggerPresent Then
                        Return True
                    End If
                End If
            Catch
            End Try

        Catch
        End Try
        Return False
    End Function

#End Region

End Class
End Namespace
