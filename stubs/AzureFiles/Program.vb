' Replacement for the Azure Files service (the server side of Microsoft.WindowsAzure.Storage.File.CloudFile): an HTTP
' listener on 127.0.0.1 serving a folder. GET/HEAD read a file (whole or an x-ms-range/Range), PUT with x-ms-type: file
' creates it with x-ms-content-length bytes, PUT ?comp=range writes (x-ms-write: update) or clears (clear) the bytes of
' x-ms-range. The URI path below the host is the file's path below the folder; the SAS query is not checked.
' Usage: AzureFilesServer.exe <port> [folder]
Imports System.IO
Imports System.Net

Module Program

    Private m_strRoot As String

    Function Main(ByVal args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("Usage: AzureFilesServer.exe <port> [folder]")
            Return 1
        End If
        m_strRoot = Path.GetFullPath(If(args.Length > 1, args(1), Environment.CurrentDirectory))
        Dim l_objListener As New HttpListener
        l_objListener.Prefixes.Add("http://127.0.0.1:" & CInt(args(0)) & "/")
        l_objListener.Start()
        Console.WriteLine("Serving " & m_strRoot & " on http://127.0.0.1:" & CInt(args(0)) & "/")
        Do
            Dim l_objContext As HttpListenerContext = l_objListener.GetContext()
            Try
                Answer(l_objContext)
            Catch l_objException As Exception
                Console.Error.WriteLine(l_objException.ToString())
                Try
                    SendError(l_objContext.Response, 500, "InternalError", l_objException.Message)
                Catch
                End Try
            End Try
        Loop
    End Function

    Private Sub Answer(ByVal Context As HttpListenerContext)
        Dim l_objRequest As HttpListenerRequest = Context.Request
        Dim l_objResponse As HttpListenerResponse = Context.Response
        Console.WriteLine(l_objRequest.HttpMethod & " " & l_objRequest.Url.PathAndQuery.Split("?"c)(0) & " " & l_objRequest.QueryString("comp") & " " & l_objRequest.Headers("x-ms-range"))
        l_objResponse.Headers("x-ms-request-id") = Guid.NewGuid().ToString()
        l_objResponse.Headers("x-ms-version") = If(l_objRequest.Headers("x-ms-version"), "2018-03-28")

        Dim l_strFile As String = Path.GetFullPath(Path.Combine(m_strRoot, Uri.UnescapeDataString(l_objRequest.Url.AbsolutePath.TrimStart("/"c)).Replace("/"c, Path.DirectorySeparatorChar)))
        If Not l_strFile.StartsWith(m_strRoot & Path.DirectorySeparatorChar, StringComparison.Ordinal) Then
            SendError(l_objResponse, 400, "InvalidUri", "The path lies outside the served folder.")
            Return
        End If

        Select Case l_objRequest.HttpMethod
            Case "GET", "HEAD"
                If Not File.Exists(l_strFile) Then
                    SendError(l_objResponse, 404, "ResourceNotFound", "The specified resource does not exist.")
                    Return
                End If
                Dim l_bytContent As Byte() = File.ReadAllBytes(l_strFile)
                Dim l_lngFirst As Long = 0
                Dim l_lngLast As Long = l_bytContent.LongLength - 1
                Dim l_strRange As String = If(l_objRequest.Headers("x-ms-range"), l_objRequest.Headers("Range"))
                If l_strRange IsNot Nothing Then
                    ParseRange(l_strRange, l_lngFirst, l_lngLast)
                    l_lngLast = Math.Min(l_lngLast, l_bytContent.LongLength - 1)
                    If l_lngFirst >= l_bytContent.LongLength Then
                        SendError(l_objResponse, 416, "InvalidRange", "The range specified is invalid for the current size of the resource.")
                        Return
                    End If
                    l_objResponse.StatusCode = 206
                    l_objResponse.Headers("Content-Range") = "bytes " & l_lngFirst & "-" & l_lngLast & "/" & l_bytContent.LongLength
                Else
                    l_objResponse.StatusCode = 200
                End If
                SetFileHeaders(l_objResponse, l_strFile)
                l_objResponse.Headers("x-ms-type") = "File"
                l_objResponse.Headers("Accept-Ranges") = "bytes"
                l_objResponse.ContentType = "application/octet-stream"
                l_objResponse.ContentLength64 = l_lngLast - l_lngFirst + 1
                If l_objRequest.HttpMethod = "GET" Then l_objResponse.OutputStream.Write(l_bytContent, CInt(l_lngFirst), CInt(l_lngLast - l_lngFirst + 1))
                l_objResponse.Close()

            Case "PUT"
                If l_objRequest.QueryString("comp") = "range" Then
                    If Not File.Exists(l_strFile) Then
                        SendError(l_objResponse, 404, "ResourceNotFound", "The specified resource does not exist.")
                        Return
                    End If
                    Dim l_lngFirst, l_lngLast As Long
                    ParseRange(l_objRequest.Headers("x-ms-range"), l_lngFirst, l_lngLast)
                    Using l_objFile As New FileStream(l_strFile, FileMode.Open, FileAccess.Write)
                        If l_lngLast >= l_objFile.Length Then
                            SendError(l_objResponse, 416, "InvalidRange", "The range specified is invalid for the current size of the resource.")
                            Return
                        End If
                        l_objFile.Position = l_lngFirst
                        If String.Equals(l_objRequest.Headers("x-ms-write"), "clear", StringComparison.OrdinalIgnoreCase) Then
                            l_objFile.Write(New Byte(CInt(l_lngLast - l_lngFirst)) {}, 0, CInt(l_lngLast - l_lngFirst + 1))
                        Else
                            ' Azure Files rejects an update whose body length is not the length of
                            ' the range. Here the whole body is copied from the range's first
                            ' byte, whatever its length.
                            l_objRequest.InputStream.CopyTo(l_objFile)
                        End If
                    End Using
                Else
                    ' Any PUT without comp=range ends up here and creates or truncates the file.
                    ' Azure Files also requires the x-ms-type: file and x-ms-content-length
                    ' headers; this server checks neither and takes a missing length as 0.
                    If Not Directory.Exists(Path.GetDirectoryName(l_strFile)) Then
                        SendError(l_objResponse, 404, "ParentNotFound", "The specified parent path does not exist.")
                        Return
                    End If
                    Using l_objFile As New FileStream(l_strFile, FileMode.Create, FileAccess.Write)
                        l_objFile.SetLength(CLng(If(l_objRequest.Headers("x-ms-content-length"), "0")))
                    End Using
                End If
                l_objResponse.StatusCode = 201
                SetFileHeaders(l_objResponse, l_strFile)
                l_objResponse.ContentLength64 = 0
                l_objResponse.Close()

            Case Else
                ' Azure Files also accepts DELETE for a file. This server answers 405 to DELETE
                ' and to every verb other than GET, HEAD and PUT.
                SendError(l_objResponse, 405, "UnsupportedHttpVerb", "The resource doesn't support the specified HTTP verb.")
        End Select
    End Sub

    ''' <summary>Reads "bytes=first-last" (last may be missing: to the end).</summary>
    Private Sub ParseRange(ByVal Range As String, ByRef First As Long, ByRef Last As Long)
        Dim l_strBounds As String() = Range.Substring(Range.IndexOf("="c) + 1).Split("-"c)
        First = CLng(l_strBounds(0))
        Last = If(l_strBounds.Length > 1 AndAlso l_strBounds(1) <> "", CLng(l_strBounds(1)), Long.MaxValue)
    End Sub

    Private Sub SetFileHeaders(ByVal Response As HttpListenerResponse, ByVal FileName As String)
        Dim l_datModified As Date = File.GetLastWriteTimeUtc(FileName)
        Response.Headers("ETag") = """0x" & l_datModified.Ticks.ToString("X") & """"
        Response.Headers("Last-Modified") = l_datModified.ToString("R")
    End Sub

    Private Sub SendError(ByVal Response As HttpListenerResponse, ByVal Status As Integer, ByVal Code As String, ByVal Message As String)
        Dim l_bytBody As Byte() = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><Error><Code>" & Code & "</Code><Message>" & System.Security.SecurityElement.Escape(Message) & "</Message></Error>")
        Response.StatusCode = Status
        Response.Headers("x-ms-error-code") = Code
        Response.ContentType = "application/xml"
        Response.ContentLength64 = l_bytBody.Length
        Response.OutputStream.Write(l_bytBody, 0, l_bytBody.Length)
        Response.Close()
    End Sub

End Module
