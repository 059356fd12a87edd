Imports System.Runtime.InteropServices

''' <summary>
''' Sets the process error mode so that Windows shows no critical-error or missing-drive boxes
''' while the program runs unattended.
''' </summary>
Public Module CCRErrorMode

    Private Const SEM_FAILCRITICALERRORS As UInteger = &H1
    Private Const SEM_NOOPENFILEERRORBOX As UInteger = &H8000

    <DllImport("kernel32.dll")>
    Private Function SetErrorMode(uMode As UInteger) As UInteger
    End Function

    Public Sub SetError()
        Try
            SetErrorMode(SEM_FAILCRITICALERRORS Or SEM_NOOPENFILEERRORBOX)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            ' Not on Windows: there is no error mode to set.
        End Try
    End Sub

End Module
