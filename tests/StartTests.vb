Imports System.Reflection
Imports App.Holders
Imports CabineTRACK_Host_App

''' <summary>
''' The program's start: HostApplication creates the main window.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub OnCreateMainFormCreatesTheMainWindow()
        Dim host As New HostApplication()
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' OnCreateMainForm is called through reflection because it is not public. MainForm is then
        ' read on the same host, with Public added to the flags. The form is disposed so that no
        ' window outlives the test.
        GetType(HostApplication).GetMethod("OnCreateMainForm", flags).Invoke(host, Nothing)
        Dim mainForm As Form = DirectCast(GetType(HostApplication).GetProperty("MainForm", flags Or BindingFlags.Public).GetValue(host), Form)
        Assert.IsType(Of frmMain)(mainForm)
        mainForm.Dispose()
    End Sub

End Class
