' Shared helpers that find a running process's Id by name, switch the Windows Forms cursor between
' wait and default, and write a minute count as English hours-and-minutes text. getHoursMins
' splits minutes into hours and a remainder, then passes both to getTimeString to build the
' phrase. Option Strict Off lets getTimeString compare its Object arguments through late binding.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Public Module Utilities
    Private proc As Process
    ''' <summary>
    ''' Overwritten on every findOtherInstanceByName call and shared by all callers.
    ''' </summary>
    Private processes() As Process
    Public Declare Sub Sleep Lib "kernel32.dll" (ByVal dwDelay As Integer)

    ''' <summary>
    ''' Returns the Id of the first process the system lists under that name, or 0 when none is
    ''' found.
    ''' </summary>
    Friend Function findOtherInstanceByName(ByVal processName As String) As Integer
        Dim processId As Integer = 0

        processes = Process.GetProcessesByName(processName)

        For Each proc In processes

            processId = proc.Id
            Exit For

        Next proc

        Return processId

    End Function

    Public Sub showHourglassPointer()

        'UPGRADE_ISSUE: Control Screen does not support property Screen.MousePointer Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="BBD74E21-D2ED-4EA4-B799-B312B1C9D761"'
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

    End Sub

    Public Sub showStandardPointer()

        'UPGRADE_ISSUE: Control Screen does not support property Screen.MousePointer Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="BBD74E21-D2ED-4EA4-B799-B312B1C9D761"'
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Public Function getTimeString(ByRef xHours As Object, ByRef xMinutes As Object) As String
        Dim xTimeSpanStr As String

        xTimeSpanStr = ""

        ' Zero or negative hours fall to the minutes-only branch, and if both values are zero the
        ' result is an empty string.
        If xHours > 0 Then

            If xHours > 1 Then
                xTimeSpanStr = xHours & " hours"
            Else
                xTimeSpanStr = xHours & " hour"
            End If

            If xMinutes > 0 Then

                xTimeSpanStr = xTimeSpanStr & ", " & xMinutes & IIf(xMinutes > 1, " minutes", " minute")

            End If

        Else

            If xMinutes > 0 Then

                xTimeSpanStr = xMinutes & IIf(xMinutes > 1, " minutes", " minute")

            End If

        End If

        getTimeString = xTimeSpanStr

    End Function

    Public Function getHoursMins(ByVal aTimeValue As Long) As String
        Dim xHours As Integer
        Dim xMinutes As Integer
        ' Zero needs its own text because getTimeString would return an empty string for it.
        If aTimeValue = 0 Then
            getHoursMins = "0 hours, 0 minutes"
        Else
            ' For example, 135 gives 2 hours and 15 minutes, so "2 hours, 15 minutes", while 60
            ' gives just "1 hour".
            xHours = CInt(Math.Floor(aTimeValue / 60))
            xMinutes = CInt(aTimeValue - (xHours * 60))
            getHoursMins = Utilities.getTimeString(xHours, xMinutes)
        End If
    End Function

End Module
