' Stand-in for the 国土地理院 and OpenStreetMap tile servers, which can't be reached here.
' Listens on 127.0.0.1 at the port given (default 8765) and answers GET .../{z}/{x}/{y}.png or .jpg
' with a 256x256 tile it draws: its z/x/y and border, coloured by the path part before {z}.
' Anything else gets 404. picMap is pointed here with PICMAP_TILE_SERVER=http://127.0.0.1:PORT
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Drawing.Imaging

Module TileServer
    Sub Main(ByVal args() As String)
        Dim port As String = If(args.Length > 0, args(0), "8765")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("tile server on 127.0.0.1:" & port)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim m As Match = Regex.Match(ctx.Request.Url.AbsolutePath, "^(.*?)/(\d+)/(\d+)/(\d+)\.(png|jpg)$")
            If ctx.Request.HttpMethod = "GET" AndAlso m.Success Then
                Dim data() As Byte = drawTile(m.Groups(1).Value, m.Groups(2).Value & "/" & m.Groups(3).Value & "/" & m.Groups(4).Value, m.Groups(5).Value = "png")
                ctx.Response.ContentType = If(m.Groups(5).Value = "png", "image/png", "image/jpeg")
                ctx.Response.OutputStream.Write(data, 0, data.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
            ctx.Response.Close()
        Loop
    End Sub

    Private Function drawTile(ByVal mapPath As String, ByVal zxy As String, ByVal png As Boolean) As Byte()
        Dim name As String = mapPath.Substring(mapPath.LastIndexOf("/"c) + 1)
        Dim h As Integer = 0
        For Each c As Char In name
            h = (h * 31 + AscW(c)) And &HFFFFFF
        Next
        Using bmp As New Bitmap(256, 256), g As Graphics = Graphics.FromImage(bmp), ms As New MemoryStream
            g.Clear(Color.FromArgb(160 + (h And 63), 160 + ((h >> 8) And 63), 160 + ((h >> 16) And 63)))
            g.DrawRectangle(Pens.DimGray, 0, 0, 255, 255)
            g.DrawString(name & " " & zxy, SystemFonts.DefaultFont, Brushes.Black, 8, 8)
            bmp.Save(ms, If(png, ImageFormat.Png, ImageFormat.Jpeg))
            Return ms.ToArray()
        End Using
    End Function
End Module
