' Stands in for the ComponentOne controls: the picture box, a Windows Forms PictureBox.
Namespace C1.Win.C1Input
    Public Class C1PictureBox
        Inherits PictureBox
    End Class
End Namespace
