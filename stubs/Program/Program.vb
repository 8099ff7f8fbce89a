' Stand-in for the program that the updater installs and starts (bv2_2012.exe) and for the installer that it fetches
' and runs (RichTextBox.exe): a window that shows its own file name and version. stubs/start builds it at an older
' version (the installed one) and a newer one (the site's); its Description is the Comments that the updater reads.
Module Program

    Sub Main()
        Dim shown As String = IO.Path.GetFileName(Application.ExecutablePath) & " " & Application.ProductVersion
        Dim window As New Form With {.Text = shown}
        window.Controls.Add(New Label With {.Text = shown, .AutoSize = True})
        Application.Run(window)
    End Sub
End Module
