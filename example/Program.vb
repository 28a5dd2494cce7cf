' The library's example: shows its About box; the box's Copyrights button opens the Copyrights box.
Module Program

    <STAThread()> Sub Main()
        Dim about As New ClassLibrary1.formclass_frmAbout()
        about.ShowDialog()
    End Sub

End Module
