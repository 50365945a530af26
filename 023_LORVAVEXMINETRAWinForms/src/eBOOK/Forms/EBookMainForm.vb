Namespace eBook.Forms
    Partial Class EBookMainForm

        Public Sub New()
            InitializeComponent()
        End Sub

    End Class
End Namespace
