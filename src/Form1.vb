Imports System.IO
Imports System.Threading
Imports System.Net
Public Class Form1
    Public Const bbb As String = "data"
   Public ResourceFolder As String
   Public ProgressBarVal As Int64 = 0
   Public ProgressBarValStep As Int64 = 0
   ''' <summary>
   ''' GetDataSta is the status code the worker thread writes and tg_show reads: 1 to 3 are stages
   ''' in progress, 4 is success, and 11 to 14 are failures (address lookup, download, file creation
   ''' or rename, write). While it is 0, tg_show leaves the bar alone.
   ''' </summary>
   Public GetDataSta As Int64 = 0

   Public responseData As String = ""
    Public Const aaa As String = "gps"
    Public DownData() As Byte
 Public ReceivedBytes As Int64   
    Public Const eee As String = "testdog"
    Public SiteName As String
   Public ProductFolder As String
   ''' <summary>
   ''' The thread object is created once with the form, and only Button1_Click starts it.
   ''' </summary>
   Private thr_lob As New Thread(AddressOf Lob_BackgroundProcess)
      
    ''' <summary>
    ''' Runs on thr_lob. It reads a text body that holds a second address, streams that resource
    ''' into a .tmp file, then puts the file in place of eData_.bin. Every exit sets GetDataSta
    ''' instead of throwing, because the UI learns the outcome only through that field.
    ''' </summary>
    Public Sub Lob_BackgroundProcess()
        ResourceFolder = "resources"
        ProgressBarValStep = 5
        SiteName = "demo"
        ProductFolder = "Dog"


      ' The body of this first response is used as the address of the data to download.
      Dim request As HttpWebRequest = WebRequest.Create("http://www." + SiteName + "-data.example/" + ResourceFolder + "/" + ProductFolder + "/URL_CN_WY")
        Dim sr As StreamReader

        Try
            sr = New StreamReader(request.GetResponse().GetResponseStream())
        Catch ex As Exception
            GetDataSta = 11
          
            Exit Sub
        End Try

     
        Try
            responseData = sr.ReadToEnd()
        Catch ex As Exception
            sr.Close()
            GetDataSta = 11
            Exit Sub

        End Try
        sr.Close()
        ProgressBarValStep = 10
        ' An empty body leaves no address to follow, so it is reported as a lookup failure (11).
        If (responseData.Length = 0) Then
            GetDataSta = 11
           
            Exit Sub
        End If
        GetDataSta = 2
        Dim RequestData As HttpWebRequest
        Try
            ' WebRequest.Create throws on a malformed or unsupported URI, and that is reported as
            ' a download failure (12).
            RequestData = WebRequest.Create(responseData)

        Catch ex As Exception
            GetDataSta = 12
           
            Exit Sub

        End Try

        '执行远程命令
        Dim SR_Data As StreamReader
        Try
            SR_Data = New StreamReader(RequestData.GetResponse().GetResponseStream())

        Catch ex As Exception
            GetDataSta = 12
           
            Exit Sub

        End Try
        GetDataSta = 3
        ' Writing under a .tmp name first means a failed transfer leaves the existing eData_.bin
        ' untouched.
        Dim LOBFILE As String = Environment.CurrentDirectory + "//eData_.bin"
        Dim FileStreamLOB As FileStream
        Try
            FileStreamLOB = File.Create(LOBFILE + ".tmp")

        Catch ex As Exception
            SR_Data.Close()
            GetDataSta = 13
           
            Exit Sub

        End Try

        ' Bytes are gathered here and written in blocks of 102400 (1024*100). The last partial
        ' block is written when ReadByte returns -1 at the end of the stream.
        Dim lobBytes(102400) As Byte
        Dim Cnt As Int64 = 0
        Dim st As Int16
        Dim bufferCount As Int64 = 0
        Do
            Try
                st = SR_Data.BaseStream.ReadByte()
            Catch ex As Exception
                FileStreamLOB.Close()
                SR_Data.Close()
                GetDataSta = 14
                
                Exit Sub

            End Try
            ReceivedBytes = Cnt
            If st >= 0 Then
                lobBytes(bufferCount) = st
                Cnt = Cnt + 1
                bufferCount = bufferCount + 1
                If bufferCount >= 1024 * 100 Then
                    Try
                        FileStreamLOB.Write(lobBytes, 0, 1024 * 100)
                    Catch ex As Exception
                        FileStreamLOB.Close()
                        SR_Data.Close()
                        GetDataSta = 14
                       
                        Exit Sub

                    End Try
                    bufferCount = 0
                    ' The first 4,800,000 bytes map onto progress targets from 10 to 100. For
                    ' example, after 24 blocks (2,457,600 bytes) the target is 10 +
                    ' 2457600*90/4800000 = 56.08, stored as 56. Past that count the target is not
                    ' raised further.
                    If Cnt <= 4800000 Then
                        ProgressBarValStep = 10 + Cnt * 90 / 4800000
                    End If

                End If
              
            Else
                If bufferCount > 0 Then
                    Try
                        FileStreamLOB.Write(lobBytes, 0, bufferCount)
                    Catch ex As Exception
                        FileStreamLOB.Close()
                        SR_Data.Close()
                        GetDataSta = 14
                      
                        Exit Sub

                    End Try
                    bufferCount = 0
                    If Cnt <= 4800000 Then
                        ProgressBarValStep = 10 + Cnt * 90 / 4800000
                    End If

                End If
            End If
        Loop Until (st < 0)


        FileStreamLOB.Close()
        SR_Data.Close()
        Try
            ' File.Delete does not throw when eData_.bin is absent. File.Move fails if the
            ' destination exists, so the delete has to come first.
            File.Delete(LOBFILE)
            File.Move(LOBFILE + ".tmp", LOBFILE)
        Catch ex As Exception
            GetDataSta = 13
            Exit Sub
        End Try
        GetDataSta = 4
    End Sub
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A small first target makes the bar move before the worker sets its own values.
        ProgressBarValStep = 2
        
        Label1.Text = "新数据下载中，请稍后..."
      
        responseData = "\0"
        ReceivedBytes = 0
        ' Status 1 makes the next Timer1 tick start updating the label and the bar.
        GetDataSta = 1
            Application.DoEvents()
        ' Disabling the button blocks a second Start call on a thread that has already been
        ' started.
        Button1.Enabled = False
        '后台执行远程命令
        thr_lob.Start()

        
        

    End Sub
    ''' <summary>
    ''' Runs on every Timer1 tick on the UI thread. It turns GetDataSta into a message and moves
    ''' ProgressBar1 toward the worker's target.
    ''' </summary>
    Public Sub tg_show()
        '显示远程命令状态
        
        If GetDataSta = 1 Then
            Label1.Text = "新数据下载中，请稍后..."
          

        ElseIf GetDataSta = 2 Then
        
            Label1.Text = "新数据下载中，请稍后..."

        ElseIf GetDataSta = 3 Then

            Label1.Text = "新数据写入中，请稍后..."

        ElseIf GetDataSta = 4 Then

            Label1.Text = "数据更新成功！！！"
            ProgressBarValStep = 100
        ElseIf GetDataSta = 11 Then

            Label1.Text = "数据版本查询失败，请稍后重新打开升级工具再试..."
            ' Each failure state sets the target to 0, so the bar drops straight back to empty.
            ProgressBarValStep = 0

        ElseIf GetDataSta = 12 Then

            Label1.Text = "新数据下载失败，请稍后重新打开升级工具再试..."
            ProgressBarValStep = 0
        ElseIf GetDataSta = 13 Then

            Label1.Text = "文件创建失败，请确认设备连接是否正常或格式化U盘后再试..."
            ProgressBarValStep = 0
        ElseIf GetDataSta = 14 Then

            Label1.Text = "新数据写入失败，请确认设备连接是否正常或格式化U盘后再试..."
            ProgressBarValStep = 0
        End If
            If GetDataSta > 0 Then
                If ProgressBarValStep = 100 Then
                    ProgressBarVal = 100
                ElseIf ProgressBarValStep = 0 Then
                    ProgressBarVal = 0
                ElseIf ProgressBarVal < ProgressBarValStep Then
                    ProgressBarVal = ProgressBarVal + 1
                End If
                ProgressBar1.Value = ProgressBarVal
                Application.DoEvents()
            End If

    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        tg_show()
    End Sub

    Private Sub Form_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Abort stops the download thread when the window closes during a transfer.
        thr_lob.Abort()

        Dispose()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 
    End Sub
End Class
