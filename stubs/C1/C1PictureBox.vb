' Stands in for the ComponentOne controls: a picture box.
Namespace C1.Win.C1Input
    ''' <summary>Picture box: a Windows Forms PictureBox.</summary>
    Public Class C1PictureBox
        Inherits PictureBox
    End Class
End Namespace
