#Region "Imports"

Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Imports Westwind.Utilities.Data
Imports Westwind.Utilities.Configuration

Imports RenleTro
Imports RenleTro.CabineTRACK.Lordezo
Imports RenleTro.CabineTRACK.CALVENEX
Imports RenleTro.Data
Imports RenleTro.Logger
Imports RenleTro.NAAP
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.Threading
Imports RenleTro.Utility

Imports App.Singletons

#End Region 'Imports

Namespace CabineTRACK_Host_App
Partial Public Class StationManager

#Region "Methods"

    Private Function GetReadLocation(ByVal TagObs As TagObservation) As String
        ' The text is appended before Substring so a short station name does not make Substring
        ' throw.
        Dim StnName As String = (TagObs.StationName & StringTable.ReadString(18420)).Substring(EmbeddedBytes.ReadInt(6092), EmbeddedBytes.ReadInt(6096))
        ' Mod keeps the reader id and antenna within a fixed range before they are appended to the
        ' location text.
        Dim ReaderStr As String = (TagObs.ReaderId Mod EmbeddedBytes.ReadInt(6100)).ToString

        Return StnName & ReaderStr & (TagObs.Antenna Mod EmbeddedBytes.ReadInt(6104)).ToString
    End Function

    ''' <summary>
    ''' Reconnects only when more seconds than the stored threshold have passed since LastAttempt.
    ''' LastAttempt starts at DateTime.MinValue, so the first check always tries. The lost, restored
    ''' and failed messages are only written when the connection was previously up.
    ''' </summary>
    Private Function CheckDBConnection(ByVal DBDescription As String, ByVal DBConn As SqlConnectionManager, ByVal ConnStr As String, ByRef WasConnected As Boolean, ByRef LastAttempt As DateTime) As Boolean
        If Not DBConn.IsConnected Then
            If WasConnected Then
                Log.Write(CType(EmbeddedBytes.ReadInt(6108), LogLevel), StringTable.ReadString(18437), DBDescription)
            End If

            Dim TimeSinceLastAttempt As TimeSpan = DateTime.Now.Subtract(LastAttempt)

            If TimeSinceLastAttempt.TotalSeconds > EmbeddedBytes.ReadDouble(6120) Then
                DBConn.Connect(ConnStr, EmbeddedBytes.ReadInt(6128))

                Dim Connected As Boolean = DBConn.IsConnected

                If WasConnected Then
                    If Connected Then
                        Log.Write(CType(EmbeddedBytes.ReadInt(6132), LogLevel), StringTable.ReadString(18546), DBDescription)
                    Else
                        Log.Write(CType(EmbeddedBytes.ReadInt(6144), LogLevel), StringTable.ReadString(18631), DBDescription)
                    End If
                End If

                WasConnected = Connected
                LastAttempt = DateTime.Now
            End If
        Else
            WasConnected = EmbeddedBytes.ReadInt(6156) <> 0
        End If
    End Function

    Protected Sub SendStatusChangedEmail(ByVal StnStatusEvent As StationStatusEvent)
        ' Nothing is built when notification is disabled. The send result is not acted on.
        If EmailNotifier.IsEnabled Then
            Dim Body As StringBuilder = New StringBuilder

            Body.AppendLine(StringTable.ReadString(19344))
            Body.AppendLine()
            Body.AppendLine(StringTable.ReadString(19419) & StnStatusEvent.StnConfig.Name)
            Body.AppendLine(StringTable.ReadString(19458) & StnStatusEvent.StnConfig.Description)
            Body.AppendLine()
            ' Each line starts with a marker chosen by whether that flag changed, followed by the
            ' new state.
            Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsOnLineChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19503) & DirectCast(IIf(StnStatusEvent.NewStatus.IsOnLine, StringTable.ReadString(10774), StringTable.ReadString(19540)), String))
            Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsEnabledChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19565) & DirectCast(IIf(StnStatusEvent.NewStatus.IsEnabled, StringTable.ReadString(7025), StringTable.ReadString(19602)), String))
            Body.AppendLine(DirectCast(IIf(StnStatusEvent.IsRunningChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19627) & DirectCast(IIf(StnStatusEvent.NewStatus.IsRunning, StringTable.ReadString(10823), StringTable.ReadString(19664)), String))
            Body.AppendLine(DirectCast(IIf(StnStatusEvent.ReaderOnLineChanged, StringTable.ReadString(19497), StringTable.ReadString(19500)), String) & StringTable.ReadString(19689) & DirectCast(IIf(StnStatusEvent.NewStatus.ReaderIsOnLine, StringTable.ReadString(10774), StringTable.ReadString(19540)), String))
            Body.AppendLine()
            Body.AppendLine(DateTime.Now.ToString)

            Dim Sent As Boolean = EmailNotifier.SendEmail(Body.ToString)
        End If
    End Sub

#End Region 'Methods

End Class
End Namespace 'CabineTRACK_Host_App
