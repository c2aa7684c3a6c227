Public Class Form1Tests
    <Fact>
    Public Sub StartAndCloseBeforeAnyDownload()
        Dim form As New Form1()
        form.Show()
        Assert.Equal("E-Dog_Data_Update_Tools_V0.3_M", form.Text)
        Assert.Equal("点击更新按钮开始下载更新数据包。", form.Label1.Text)
        form.Close()
        Assert.True(form.IsDisposed)
    End Sub
End Class
