' Starts a program with Shell and blocks the caller until that process exits. The process ID from
' Shell is opened for query rights only, and the handle is polled with GetExitCodeProcess every 50
' ms while DoEvents keeps the message loop running. The handle is closed once the loop ends.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Module modBlockShell
    Private Declare Function GetExitCodeProcess Lib "Kernel32" ( _
    ByVal hProcess As IntPtr, ByRef lpExitCode As Integer) As Integer
    Private Declare Function OpenProcess Lib "Kernel32" ( _
    ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, _
    ByVal dwProcessId As Integer) As IntPtr
    Private Declare Sub Sleep Lib "Kernel32" (ByVal dwMilliseconds As Integer)
    Private Declare Function CloseHandle Lib "Kernel32" (ByVal hObject As IntPtr) As Integer
    ''' <summary>
    ''' GetExitCodeProcess reports 259 while the process runs, so a program that exits with code 259
    ''' also keeps the loop going.
    ''' </summary>
    Private Const STILL_ACTIVE As Integer = 259
    Private Const PROCESS_QUERY_INFORMATION As Integer = 1024

    Public Sub WaitFor(ByVal lsFilePath As String)
        Dim lhProc As IntPtr, lCode As Integer

        lhProc = OpenProcess(PROCESS_QUERY_INFORMATION, _
                        False, Shell(lsFilePath, AppWinStyle.NormalFocus))
        Do
            GetExitCodeProcess(lhProc, lCode)
            Sleep(50)
            ' Pumping messages keeps the form repainting during the wait, but it also lets user
            ' input re-enter the application.
            Application.DoEvents()
        Loop While lCode = STILL_ACTIVE
        CloseHandle(lhProc)
    End Sub
End Module
