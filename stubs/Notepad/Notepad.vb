' Stand-in for Notepad: a read-only window that shows the text file named on the command line,
' titled with the file's name, so that the status window's reports can be read.
Imports System.Windows.Forms

Module Notepad
    <STAThread()>
    Sub Main(ByVal args As String())
        Dim fileName As String = String.Join(" ", args)
        Dim viewer As New Form With {.Text = IO.Path.GetFileName(fileName) & " - Notepad", .Width = 700, .Height = 500}
        viewer.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                                              .Dock = DockStyle.Fill, .Text = IO.File.ReadAllText(fileName)})
        Application.Run(viewer)
    End Sub
End Module
