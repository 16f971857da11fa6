' Stand-in for the maker's cls画面 library (screen helpers), which is not to be had: the program only
' creates it.
Namespace cls画面

    Public Class mcls画面
    End Class

End Namespace
