' Hooks the current application domain's unhandled-exception event on construction and passes each
' such exception's sender and message to the caller's log action.
Imports System

Namespace Infrastructure.Utilities
    Public Class ExceptionLogger
        Private _log As Action(Of String)

        Public Sub New(ByRef log As Action(Of String))
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
            _log = log
        End Sub

        Private Sub OnUnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
            ' ExceptionObject is typed Object, so this line relies on implicit conversion to
            ' Exception.
            Dim ex As Exception = e.ExceptionObject

            HandleException(sender, ex)
        End Sub

        Private Sub HandleException(sender As Object, exception As Exception)
            _log.Invoke(String.Format("From exception logger {0} - {1}", sender, exception.Message))
        End Sub

    End Class
End Namespace
