' Stand-in for the maker's NnsTextBox library (input box), which is not to be had: the program only
' declares a variable of its type.
Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox
    End Class

End Namespace
