''' <summary>
''' Tests drive Form1 through startup, a full update, closing mid-download and the failure paths,
''' checking its GetDataSta status number, Label1, ProgressBar1 and the written eData_.bin.
''' ServeDataFolder runs before a download. It makes a fresh temp current directory and starts
''' DataServer on a free port in a background thread. It then waits until that port accepts
''' connections and points WebRequest.DefaultWebProxy at it. The proxy and the current directory are
''' process-wide, so any test that changes them leaves them changed for later tests.
''' </summary>
Public Class Form1Tests
    Private Const PackageAddress As String = "http://www.demo-data.example/resources/Dog/eData.bin"

    <Fact>
    Public Sub StartAndCloseBeforeAnyDownload()
        Dim form As New Form1()
        form.Show()
        Assert.Equal("E-Dog_Data_Update_Tools_V0.3_M", form.Text)
        Assert.Equal("点击更新按钮开始下载更新数据包。", form.Label1.Text)
        form.Close()
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub UpdateWritesThePackage()
        Dim package(150000) As Byte
        Call New Random(7).NextBytes(package)
        ' URL_CN_WY holds the package address, and eData.bin sits at that address's path under the
        ' served folder.
        Dim dog As String = ServeDataFolder(PackageAddress)
        File.WriteAllBytes(Path.Combine(dog, "eData.bin"), package)
        Dim form As New Form1()
        form.Show()
        form.Button1.PerformClick()
        ' There is no timeout here: 4 is the status the test then asserts as a finished update.
        Do While form.GetDataSta < 4
            Thread.Sleep(50)
        Loop
        Assert.Equal(4L, form.GetDataSta)
        Assert.Equal(package, File.ReadAllBytes("eData_.bin"))
        ' tg_show is called directly to move the status into Label1 and ProgressBar1.
        form.tg_show()
        Assert.Equal("数据更新成功！！！", form.Label1.Text)
        Assert.Equal(100, form.ProgressBar1.Value)
        form.Close()
    End Sub

    <Fact>
    Public Sub CloseStopsTheRunningDownload()
        Dim dog As String = ServeDataFolder(PackageAddress)
        ' The upper bound 2000000 gives 2000001 bytes, so the transfer lasts long enough to close
        ' mid-way. The three preset bytes in eData_.bin show that Close leaves the file as it was.
        File.WriteAllBytes(Path.Combine(dog, "eData.bin"), New Byte(2000000) {})
        File.WriteAllBytes("eData_.bin", New Byte() {1, 2, 3})
        Dim form As New Form1()
        form.Show()
        form.Button1.PerformClick()
        ' A status above 3 also ends the wait, so an early finish or failure cannot hang the loop.
        Do Until form.ReceivedBytes > 0 OrElse form.GetDataSta > 3
            Thread.Sleep(50)
        Loop
        form.Close()
        Thread.Sleep(200)
        ' Closing gets 200 ms to take effect, and then the count must stay unchanged for 500 ms
        ' more.
        Dim stoppedAt As Long = form.ReceivedBytes
        Thread.Sleep(500)
        Assert.Equal(stoppedAt, form.ReceivedBytes)
        Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes("eData_.bin"))
    End Sub

    <Fact>
    Public Sub UpdateFailuresShowInTheStatusLine()
        Dim form As New Form1()
        ' The port has just been released, so nothing is listening there and the version query
        ' fails with 11.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & FreePort())
        AssertFails(form, 11, "数据版本查询失败，请稍后重新打开升级工具再试...")
        Dim dog As String = ServeDataFolder("")
        AssertFails(form, 11, "数据版本查询失败，请稍后重新打开升级工具再试...")
        File.WriteAllText(Path.Combine(dog, "URL_CN_WY"), PackageAddress)
        AssertFails(form, 12, "新数据下载失败，请稍后重新打开升级工具再试...")
        File.WriteAllBytes(Path.Combine(dog, "eData.bin"), New Byte() {1, 2, 3})
        Directory.CreateDirectory("eData_.bin")
        AssertFails(form, 13, "文件创建失败，请确认设备连接是否正常或格式化U盘后再试...")
        form.Dispose()
    End Sub

    Private Shared Sub AssertFails(ByVal form As Form1, ByVal status As Long, ByVal text As String)
        ' The status is asserted right after this call, and the same form is reused for all four
        ' cases.
        form.Lob_BackgroundProcess()
        Assert.Equal(status, form.GetDataSta)
        form.tg_show()
        Assert.Equal(text, form.Label1.Text)
        Assert.Equal(0, form.ProgressBar1.Value)
    End Sub

    ' Starts the data server stand-in on a new folder whose URL_CN_WY holds the given text,
    ' points the program at it and gives it a new current directory; returns the folder of URL_CN_WY.
    Private Shared Function ServeDataFolder(ByVal urlCnWy As String) As String
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim www As String = Path.Combine(Environment.CurrentDirectory, "www")
        Dim dog As String = Directory.CreateDirectory(Path.Combine(www, "resources", "Dog")).FullName
        File.WriteAllText(Path.Combine(dog, "URL_CN_WY"), urlCnWy)
        Dim port As Integer = FreePort()
        Dim server As New Thread(Sub() DataServer.Main({port.ToString(), www}))
        server.IsBackground = True
        server.Start()
        ' Connects every 50 ms until the server thread is listening, so the form's first request
        ' cannot reach a closed port.
        Do
            Try
                Using client As New TcpClient("127.0.0.1", port)
                End Using
                Exit Do
            Catch ex As SocketException
                Thread.Sleep(50)
            End Try
        Loop
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
        Return dog
    End Function

    Private Shared Function FreePort() As Integer
        ' Port 0 makes the system pick an unused port, which is read back and then released.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function
End Class
