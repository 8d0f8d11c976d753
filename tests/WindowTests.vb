Imports System.Resources

Public Class WindowTests

    ''' <summary>
    ''' Only the top-left pixel of the resource bitmap and of the shown image is compared.
    ''' </summary>
    Private Shared Sub AssertResourceImage(ByVal resourceName As String, ByVal shown As Image)
        Dim resource As Bitmap = CType(New ResourceManager("ZoneDial_Status_Window.Resources", GetType(Main).Assembly).GetObject(resourceName), Bitmap)
        Assert.Equal(resource.GetPixel(0, 0), CType(shown, Bitmap).GetPixel(0, 0))
    End Sub

    <Fact>
    Public Sub CollapseAndExpand()
        UseNewWorkingFolder()
        Using window As Main = NewWindow()
            Dim button As PictureBox = CType(window.Controls("picboxExpandCollapse"), PictureBox)
            ' The collapse and minimize boxes sit at the right edge, which a window manager cuts off past the maximum width.
            Assert.True(window.Width <= window.MaximumSize.Width)

            ' The first click should collapse the window to 50 pixels below the bottom of lblDBcon
            ' and show the expand image.
            RunHandler(window, "picboxExpandCollapse_Click")
            AssertResourceImage("expand", button.Image)
            Assert.Equal(window.Controls("lblDBcon").Bottom + 50, window.Height)

            ' A second click restores the full height of 556 and the shrink1 image.
            RunHandler(window, "picboxExpandCollapse_Click")
            AssertResourceImage("shrink1", button.Image)
            Assert.Equal(556, window.Height)
        End Using
    End Sub

    <Fact>
    Public Sub Minimize()
        UseNewWorkingFolder()
        Using window As Main = NewWindow()
            window.WindowState = FormWindowState.Normal
            RunHandler(window, "picboxMinimize_Click")
            Assert.Equal(FormWindowState.Minimized, window.WindowState)
        End Using
    End Sub

    <Fact>
    Public Sub Refresh_RunsTheNextHeartbeatAtOnce()
        UseNewWorkingFolder()
        Using window As Main = NewWindow()
            ' The heartbeat may run through the message loop, so the loop pumps messages for up to
            ' 5 seconds until lblLastRun leaves its starting text.
            RunHandler(window, "btnRefresh_Click")
            Dim deadline As Date = Now.AddSeconds(5)
            Do While LabelText(window, "lblLastRun") = "initializing window" AndAlso Now < deadline
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Assert.StartsWith("last run ", LabelText(window, "lblLastRun"))
        End Using
    End Sub

    <Fact>
    Public Sub TimeText_SingularPluralAndZeroParts()
        ' getTimeString drops a zero part and uses the singular for 1, giving an empty string for
        ' 0 and 0. getHoursMins splits 125 minutes into 2 and 5 and keeps both parts even when
        ' they are zero.
        Assert.Equal("1 hour", getTimeString(1, 0))
        Assert.Equal("2 hours, 5 minutes", getTimeString(2, 5))
        Assert.Equal("45 minutes", getTimeString(0, 45))
        Assert.Equal("", getTimeString(0, 0))
        Assert.Equal("2 hours, 5 minutes", getHoursMins(125))
        Assert.Equal("1 hour", getHoursMins(60))
        Assert.Equal("0 hours, 0 minutes", getHoursMins(0))
    End Sub
End Class
