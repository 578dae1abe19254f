' Stand-in for the web service that answers the panel's update check (TTSCWeb.UpdatePresent), whose
' server can't be had. It answers that SOAP call on 127.0.0.1: "True" when the asked version is older
' than the newest one it serves, "False" when it is not, and an error text when the asked version is
' not a version. The panel reaches it through the http_proxy setting.
' Usage: UpdateServer.exe <port> <newest version, such as 05130600>
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

Module UpdateServer

    Sub Main(ByVal args() As String)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Serving version " & args(1) & " on 127.0.0.1:" & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim request As String = ReadRequest(stream)
                Dim asked As String = Regex.Match(request, "<strN>([^<]*)</strN>").Groups(1).Value
                Dim body As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                    "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
                    "<UpdatePresentResponse xmlns=""TTSCWeb""><UpdatePresentResult>" & Answer(asked, args(1)) &
                    "</UpdatePresentResult></UpdatePresentResponse></soap:Body></soap:Envelope>"
                Dim bytes() As Byte = Encoding.UTF8.GetBytes(body)
                Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/xml; charset=utf-8" & vbCrLf &
                    "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(bytes, 0, bytes.Length)
            End Using
        Loop
    End Sub

    ''' <summary>Versions are strings of digits, such as 05130503, compared digit by digit.</summary>
    Function Answer(ByVal asked As String, ByVal newest As String) As String
        If Not Regex.IsMatch(asked, "^\d+$") Then Return "Error: not a version"
        Return CStr(asked.PadLeft(newest.Length, "0"c) < newest.PadLeft(asked.Length, "0"c))
    End Function

    ''' <summary>Reads the headers and the body that Content-Length gives; answers Expect: 100-continue.</summary>
    Function ReadRequest(ByVal stream As NetworkStream) As String
        Dim data As New List(Of Byte), one(0) As Byte
        Do Until data.Count >= 4 AndAlso Encoding.ASCII.GetString(data.GetRange(data.Count - 4, 4).ToArray()) = vbCrLf & vbCrLf
            If stream.Read(one, 0, 1) = 0 Then Return ""
            data.Add(one(0))
        Loop
        Dim head As String = Encoding.ASCII.GetString(data.ToArray())
        If Regex.IsMatch(head, "^Expect:\s*100-continue", RegexOptions.IgnoreCase Or RegexOptions.Multiline) Then
            Dim go() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            stream.Write(go, 0, go.Length)
        End If
        Dim length As Integer = CInt("0" & Regex.Match(head, "^Content-Length:\s*(\d+)", RegexOptions.IgnoreCase Or RegexOptions.Multiline).Groups(1).Value)
        Dim body(length - 1) As Byte, got As Integer = 0
        Do While got < length
            Dim n As Integer = stream.Read(body, got, length - got)
            If n = 0 Then Exit Do
            got += n
        Loop
        Return head & Encoding.UTF8.GetString(body, 0, got)
    End Function
End Module
