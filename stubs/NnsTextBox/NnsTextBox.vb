'//=====================================================================================
'// Stand-in for the suite's input text box control (NnsTextBox): a TextBox.
'//=====================================================================================
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox
    End Class
End Namespace
