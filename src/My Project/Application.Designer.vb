Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.TIFDPIConverter.frmTIFFDPIConvertor
        End Sub
    End Class
End Namespace
