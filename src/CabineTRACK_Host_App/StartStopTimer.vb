' Wraps a one-shot System.Threading.Timer: Start arms it only when no timer exists, Stop disposes
' and clears it, and Reset restarts the countdown from the full period.
Imports System.Threading

Namespace CabineTRACK_Host_App
Public Class StartStopTimer
    Implements IDisposable

#Region "Variables"
    Protected mCallback As TimerCallback
    Protected mPeriod As TimeSpan
    Protected mTimer As Timer

#End Region

#Region "Public Methods"
    Public Sub New(ByVal Callback As TimerCallback, ByVal Period As TimeSpan)
        mCallback = Callback
        mPeriod = Period
    End Sub

    Public Sub Reset()
        ' Stopping first is required, because Start does nothing while a timer still exists.
        Me.Stop()
        Me.Start()
    End Sub

    Public Sub [Stop]()
        If mTimer Is Nothing = False Then
            mTimer.Dispose()
            mTimer = Nothing
        End If
    End Sub

    Public Sub Start()
        If mTimer Is Nothing Then
            ' Timeout.Infinite as the interval fires the callback once, after mPeriod, per Start.
            mTimer = New Timer(mCallback, Nothing, CInt(mPeriod.TotalMilliseconds), Timeout.Infinite)
        End If
    End Sub
#End Region

#Region "IDisposable Implementation"

    Public Sub Dispose() Implements IDisposable.Dispose
        If mTimer Is Nothing = False Then
            mTimer.Dispose()
        End If
    End Sub

#End Region

End Class

End Namespace
