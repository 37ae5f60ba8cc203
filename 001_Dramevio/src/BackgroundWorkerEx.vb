Imports System.ComponentModel
Imports System.Threading

Namespace TeamAgile.Threading
    ''' <summary>
    ''' A BackgroundWorker whose CancelImmediately aborts the running work at once; the work is
    ''' then reported cancelled.
    ''' </summary>
    Public Class BackgroundWorkerEx
        Inherits BackgroundWorker

        Private mThread As Thread
        Private mAborted As Boolean

        Protected Overrides Sub OnDoWork(ByVal e As DoWorkEventArgs)
            mAborted = False
            mThread = Thread.CurrentThread
            Try
                MyBase.OnDoWork(e)
            Catch ex As ThreadAbortException
                Thread.ResetAbort()
            Finally
                mThread = Nothing
            End Try
            If mAborted Then e.Cancel = True
        End Sub

        Public Sub CancelImmediately()
            If WorkerSupportsCancellation Then CancelAsync()
            Dim t As Thread = mThread
            If t IsNot Nothing Then
                mAborted = True
                t.Abort()
            End If
        End Sub
    End Class
End Namespace
