' Declares an empty ScreenCapture class with no members.
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Public Class ScreenCapture

End Class
