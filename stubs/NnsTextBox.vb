' Stand-in for the maker's shared control library NnsTextBox: its text box, used here as a plain TextBox.
Namespace NnsTextBox

    ''' <summary>The maker's text box; a plain TextBox.</summary>
    Public Class NnsTextBox
        Inherits TextBox
    End Class

End Namespace
