' Stand-in: the COM WebBrowser type (SHDocVw) does not exist here. This type only lets the
' archive browser's field compile; the form browses with the Windows Forms WebBrowser control.
Namespace Global.SHDocVw
    Public Class WebBrowser
    End Class
End Namespace
