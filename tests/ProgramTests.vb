Imports System.ComponentModel
Imports System.IO

''' <summary>
''' The entry point of the tests of what ends the program, each run in a process of its own: it
''' runs the window's handler named on the command line, behind the licence check. The process
''' ends with 0 only if the handler ends the program.
''' </summary>
Module EndingHandlers
    Function Main(ByVal args As String()) As Integer
        RunHandler(NewWindow(), args(0), New CancelEventArgs())
        Return 1
    End Function
End Module

Public Class ProgramTests

    Private Shared Function Launch(ByVal program As String, ByVal arguments As String) As Process
        Return Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program) & """ " & arguments) With {.UseShellExecute = False})
    End Function

    Private Shared Function RunTool(ByVal tool As String, ByVal arguments As String) As String
        Using run As Process = Process.Start(New ProcessStartInfo(tool, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output As String = run.StandardOutput.ReadToEnd()
            run.WaitForExit()
            Return output
        End Using
    End Function

    <Fact>
    Public Sub Start_RefusedLicenceEndsTheProgram()
        UseNewWorkingFolder()
        Using program As Process = Launch("ZoneDialStatusWindow.exe", "")
            Try
                ' The refusal waits in a message box, titled with the program's name, until it is
                ' acknowledged.
                Assert.NotEqual("", RunTool("timeout", "30 xdotool search --sync --onlyvisible --name ^ZoneDialStatusWindow$").Trim())
                Assert.False(program.HasExited)
                RunTool("xdotool", "key Return")
                Assert.True(program.WaitForExit(10000))
                Assert.Equal(0, program.ExitCode)
                ' Nothing behind the check ran: no "activated" line was logged.
                Assert.False(File.Exists(LogFile))
            Finally
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub

    <Theory>
    <InlineData("Main_Window_Closing")>
    <InlineData("btnClose_Click")>
    Public Sub Closing_EndsTheProgram(ByVal handlerName As String)
        UseNewWorkingFolder()
        Using program As Process = Launch("ZoneDialStatusWindow.Tests.exe", handlerName)
            Assert.True(program.WaitForExit(30000))
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub
End Class
