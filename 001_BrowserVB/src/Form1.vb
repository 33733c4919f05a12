Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Shared Sub Main()
        ' Runs the message loop; returns only after this form closes.
        System.Windows.Forms.Application.Run(New Form1)
    End Sub

End Class
