Option Explicit On
Imports System.Net
Imports System.IO
Imports Microsoft.VisualBasic

Public Class httpClass
    ''' <summary>
    ''' The 100 to 119 ids share values at range marks: START with SIMPLE_GET, MAIN_END with EXCITE,
    ''' MIDDLE with GOOGLE, and ALL_END with ACOON.
    ''' </summary>
    Public Const HTTP_START As Short = 100
    Public Const HTTP_SIMPLE_GET As Short = 100
    Public Const HTTP_ALTAVISTA As Short = 101
    Public Const HTTP_INKTOMI As Short = 102
    Public Const HTTP_LYCOS As Short = 103
    Public Const HTTP_EXCITE As Short = 104
    Public Const HTTP_MAIN_END As Short = 104
    Public Const HTTP_YAHOO As Short = 105
    Public Const HTTP_INKTOMI2 As Short = 106
    Public Const HTTP_GOOGLE As Short = 107
    Public Const HTTP_MIDDLE As Short = 107
    Public Const HTTP_MIRAGO As Short = 108
    Public Const HTTP_IBM As Short = 109
    Public Const HTTP_INFOBEE As Short = 110
    Public Const HTTP_ESI As Short = 111
    Public Const HTTP_ALLTHEWEB As Short = 112
    Public Const HTTP_WEBSENSE As Short = 113
    Public Const HTTP_DIIBOT As Short = 114
    Public Const HTTP_MINDCRAWLER As Short = 115
    Public Const HTTP_TELLINCO As Short = 116
    Public Const HTTP_TERACRAWL As Short = 117
    Public Const HTTP_SEARCHEDU As Short = 118
    Public Const HTTP_ACOON As Short = 119
    Public Const HTTP_ALL_END As Short = 119
    ''' <summary>
    ''' These are the ids ConfigureSocket accepts as iHeader. Any other value reaches its Case Else.
    ''' </summary>
    Public Const HTTP_HEAD As Short = -2           'Head request
    Public Const HTTP_GET As Short = 0             'Standard get request
    Public Const HTTP_SocSciBot As Short = 1       'Sos Sci Bot, public release of SocSciBot
    Public Const HTTP_NET4_7 As Short = 2          'Netscape
    Public Const HTTP_IE3_01 As Short = 3          'Internet explorer 3.02
    Public Const HTTP_ITC As Short = 4             'ITC Crawler from Glaskow Uni
    Public Const HTTP_NET4_61 As Short = 5         'Netscape
    Public Const HTTP_IE5 As Short = 6             'Internet explorer 5

    'Control result variables
    Public Shared sgURL As String       'The url set by the `GetURLHTTPWebResponse procedure
    Public Shared sgHTML As String      'The HTML or error string
    Public Shared sgGet As String       'The get text from GetURLHTTPWebResponse
    Public Shared sgResponseHeader As String  'The header html/json etc
    Public Shared sgChangedURL As String        'If the url requested changed its name then this variable holds its name
    Public Shared sgContentType As String        'Content type gleaned back from the http headers
    Public Shared igHttpResponseType As Integer 'One of HttpOK, HttpChangedURL, HttpPermanentDownloadError or HttpTempDownloadError
    'webse.event variables cheat guide:
    '301 - Permanently moved - true returned
    '302 - Temporarily moved - these functions sgChangedURL holds resulting url
    '303 - Re-direct , see URL again specified in sgChangedURL, you can use this to query...also..
    '      Netscape sets sgChangedURL to "" only has it downloaded it and then .
    '304 - Not modified - you already have it (canched) 
    '305 - Proxy - sgChangedURL contains proxy name (I don't think we want to follow this)
    Public Const HttpPermanentDownloadError As Integer = 404 'igHttpResponseType is set to this if we can't get the URL
    ''' <summary>
    ''' These numbers are classification flags, not the server's code. A 500 reply, for example,
    ''' still ends as HttpPermanentDownloadError (404).
    ''' </summary>
    Public Const HttpTempDownloadError As Integer = 505
    Public Const HttpChangedURL As Integer = 303 'sgChangedURL holds the new url
    Public Const HttpOK As Integer = 200


    Public Shared bgSpecifyDownloadTextEncoding As Boolean = False
    Public Shared egDownloadTextEncoding As System.Text.Encoding = System.Text.Encoding.UTF8        'The text encoding used when reading downloaded text

    Public Shared bgOnlyDownloadText As Boolean = True              'whether not to download binary (non-text) files
    Public Shared bgCheckHeaderBeforeDownloading As Boolean = True  'Do a head check before downloading to see if the url resource is of a content type we want to download

    Public Shared sgUserAgent As String = "WebometricAnalyst" 'User agent to use when getting html
    Public Shared igGetMethod As Integer = HTTP_SocSciBot 'Holds the method we'll use to get HTML
    ''' <summary>
    ''' This holds a MsgBoxResult value. It starts at 0, so the first failure always shows the
    ''' prompt.
    ''' </summary>
    Private Shared igLastMsgBoxAnswer As Integer

    'A wrapper funciton, simplified to DO NOT report error to user
    Public Shared Sub GetURLHTTPWebResponse(ByVal sURL As String, Optional ByVal sMethod As String = "")
        ' Results come back only through the shared fields, so they must be read before the next
        ' call overwrites them.
        sgURL = sURL
        If bgCheckHeaderBeforeDownloading Then
            GetHTTPWebResponse(sURL, "HEAD")
        End If
        ' With the head check on, the GET runs only when the HEAD came back as HttpOK. A HEAD
        ' whose 200 reply carries Content-Location is flagged HttpChangedURL, so the body is never
        ' fetched.
        If Not bgCheckHeaderBeforeDownloading OrElse igHttpResponseType = HttpOK Then
            ' The check is case sensitive on "text". When the head check is on, a HEAD content
            ' type such as "application/xml" blocks the GET even though the body reader would
            ' accept it.
            If Not bgCheckHeaderBeforeDownloading Or Not bgOnlyDownloadText Or InStr(sgContentType, "text", CompareMethod.Binary) > 0 Then
                GetHTTPWebResponse(sURL, "")
            Else
                igHttpResponseType = HttpPermanentDownloadError 'its not web page text so don't download it
            End If
        End If
    End Sub

    'A wrapper funciton, simplified to DO NOT report error to user - in this function I do an explicit head request to see if I can get a change in URL
    Public Shared Sub GetURLHTTPWebHeaderToCheckForRedirect(ByVal sURL As String)
        ' HEAD replies carry no body, so sgHTML is normally left empty here.
        sgURL = sURL
        Call GetHTTPWebResponse(sURL, "HEAD")
    End Sub

    'Modifies some globals:
    'sgGet, sgHTML, sgContentType, sgResponseHeader, igHttpResponseType, sgChangedURL
    Private Shared Sub GetHTTPWebResponse(ByVal sURL As String, Optional ByVal sMethod As String = "")
        Dim hrsResponse As HttpWebResponse
        Dim hrqRequest As HttpWebRequest
        Dim hwcClient As WebHeaderCollection
        Dim srReader As StreamReader

        'turn sURL into an object that is of the type HttpWebRequest
        Try
            hrqRequest = WebRequest.Create(sURL)
        Catch ex As Exception
            sgHTML = ""
            igHttpResponseType = HttpPermanentDownloadError
            Exit Sub
        End Try

        'configure socket
        ConfigureSocket(HTTP_SocSciBot, False, hrqRequest)
        ' Redirects are not followed, so 301, 302 and 303 replies reach FlagResponseStatus and
        ' their target is stored in sgChangedURL.
        hrqRequest.AllowAutoRedirect = False
        hrqRequest.Accept = "text/html"
        ' The timeout is in milliseconds, so 50000 is 50 seconds.
        hrqRequest.Timeout = 50000
        If sMethod <> "" Then hrqRequest.Method = sMethod
        'get the client
        hwcClient = hrqRequest.Headers
        ' This records the outgoing request headers after ConfigureSocket has set them.
        sgGet = hwcClient.ToString

        'get the response
        Try
            hrsResponse = hrqRequest.GetResponse()
        Catch exWeb As WebException    'when an error occurs swallow it but extract a msg (as otherwise 404s etc throw and exception)
            ' A ProtocolError means the server answered with a status. Its response is taken from
            ' the exception so codes such as 404 or 500 are classified like any reply.
            If exWeb.Status = WebExceptionStatus.ProtocolError Then ' 404, 500 etc
                hrsResponse = exWeb.Response
            Else
                ' No reply at all, such as a timeout or a name lookup failure, counts as a
                ' temporary error. In that case sgChangedURL and sgContentType keep their values
                ' from the previous call.
                sgHTML = exWeb.Message
                igHttpResponseType = HttpTempDownloadError
                Exit Sub
            End If
        End Try

        'get headers for the response
        hwcClient = hrsResponse.Headers
        ' VB string comparison treats Nothing as "", so a missing Content-Type header takes the
        ' empty branch below.
        sgContentType = LCase(hwcClient.Get("Content-Type")) 'whether we get "Text" from the content type
        'If we have some text then add it to the data set
        If sgContentType <> "" Then
            ' Only text and application/xml bodies are read. Any other type leaves sgHTML empty,
            ' but the status is still flagged.
            If sgContentType.IndexOf("text") >= 0 OrElse sgContentType.IndexOf("application/xml") >= 0 Then
                'get html
                Try
                    ' This StreamReader constructor still honours a byte order mark. Otherwise
                    ' egDownloadTextEncoding is used, whatever charset the server declares.
                    srReader = New StreamReader(hrsResponse.GetResponseStream, egDownloadTextEncoding) 'here a text reader is created and the text encoding specified
                    sgHTML = srReader.ReadToEnd()
                    srReader.Close()
                    hrqRequest.Abort()
                    hrsResponse.Close()
                Catch ex As Exception
                    sgHTML = ""
                    Debug.WriteLine("Error getting URL:" + sURL + vbCrLf + ex.Message)
                    igHttpResponseType = HttpTempDownloadError
                    If srReader IsNot Nothing Then srReader.Close()
                    hrsResponse.Close()
                    Exit Sub
                End Try
            Else
                sgHTML = "" 'if it's not text then forget it
            End If
        Else
            sgHTML = "" 'nothing in the content type
        End If

        ' This is reached only when no exception ended the call. The status is set after the body,
        ' so a read failure above leaves the temporary error in place.
        FlagResponseStatus(hrsResponse, sURL)
        hrsResponse.Close()
    End Sub

    'Flags igHttpResponseType and sgChangedURL based on hrsResponse
    'I assume the content-location field is transitive and flag as this page is
    Private Shared Sub FlagResponseStatus(ByRef hrsResponse As HttpWebResponse, ByRef sURL As String)
        Dim hwcClient As WebHeaderCollection

        'do response
        hwcClient = hrsResponse.Headers
        sgResponseHeader = hwcClient.ToString
        Select Case hrsResponse.StatusCode
            Case HttpStatusCode.OK 'OK
                ' A 200 reply with Content-Location is reported as a changed URL, while the body
                ' read so far stays in sgHTML.
                sgChangedURL = hwcClient.Get("Content-Location")
                If sgChangedURL <> "" Then
                    igHttpResponseType = HttpChangedURL
                Else
                    igHttpResponseType = HttpOK
                End If
            Case HttpStatusCode.MovedPermanently, HttpStatusCode.Found, HttpStatusCode.SeeOther 'new uniform resource locator
                sgChangedURL = hrsResponse.Headers.Get("location")
                If InStr(sgChangedURL, "://", CompareMethod.Binary) < 1 Then
                    sgChangedURL = New Uri(New Uri(sURL), If(sgChangedURL, "")).AbsoluteUri
                End If
                igHttpResponseType = HttpChangedURL
            ' These codes are listed apart but are handled the same as Case Else, except that
            ' nothing is written to the debug output.
            Case HttpStatusCode.Unauthorized, HttpStatusCode.Forbidden, HttpStatusCode.NotFound, HttpStatusCode.Gone
                sgChangedURL = ""
                igHttpResponseType = HttpPermanentDownloadError
            Case Else 'treat as permanent error!!!
                sgChangedURL = ""
                igHttpResponseType = HttpPermanentDownloadError
                Debug.WriteLine(sURL & vbTab & "HTTP header report of error:" & sgResponseHeader)
        End Select
    End Sub

    'This private function configures the socket to 'appear as a 'legitimate browser to get through 
    'spider traps etc. The variable iHeader is passed as a variable (one of the module level constants) 
    'and hrqRequest, a WebRequest object, is passed by reference. All of the variables have defaults.
    'ONLY Modifies the passed hrqRequest
    Private Shared Sub ConfigureSocket(ByVal iHeader As Integer, ByVal bUseProxy As Boolean, ByRef hrqRequest As HttpWebRequest)
        ' HTTP_ITC overrides this with 1.0. All other cases keep 1.1.
        hrqRequest.ProtocolVersion = HttpVersion.Version11 'Default is 1.1
        'check whether to use proxy
        If bUseProxy Then
            MsgBox("Proxy servers not yet configured, sorry")
        Else
            'determine socket type to use
            Select Case iHeader
                Case HTTP_HEAD
                    MsgBox("Can't do head, sorry")
                Case HTTP_GET
                    hrqRequest.UserAgent = ""
                Case HTTP_SocSciBot
                    hrqRequest.UserAgent = sgUserAgent
                    hrqRequest.ProtocolVersion = HttpVersion.Version11
                Case HTTP_NET4_7
                    hrqRequest.UserAgent = "Mozilla/4.7 [en] (WinNT; I)"
                    hrqRequest.KeepAlive = True
                Case HTTP_IE3_01
                    hrqRequest.UserAgent = "Mozilla/2.0 (compatible; MSIE 3.02; Windows NT)"
                    hrqRequest.KeepAlive = True
                Case HTTP_ITC
                    hrqRequest.UserAgent = "User-Agent: Microsoft URL Control - 5.01.4511"
                    hrqRequest.ProtocolVersion = HttpVersion.Version10
                Case HTTP_NET4_61
                    hrqRequest.UserAgent = "Mozilla/4.61 [en] (WinNT; I)"
                    hrqRequest.KeepAlive = True
                Case HTTP_IE5
                    hrqRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 5.0; Windows 98; DigExt)"
                    hrqRequest.KeepAlive = True
                Case Else
                    MsgBox("Error: unknown list index:" & Str(iHeader))
            End Select
        End If
    End Sub

    'This private function gets the host of a URL.
    'Does NOT modify passed variables
    Private Shared Function s_GetHostFromURL(ByRef sURL As String) As String
        Dim sTemp As String 'declare the variables
        sTemp = sURL 'set the sTemp to equal sURL
        If InStr(sTemp, "http://", CompareMethod.Binary) = 1 Then
            sTemp = Mid(sTemp, InStr(sTemp, "//", CompareMethod.Binary) + 2)
            If InStr(sTemp, "/") = 0 Then
                s_GetHostFromURL = sTemp
            Else
                s_GetHostFromURL = Left(sTemp, InStr(sTemp, "/", CompareMethod.Binary) - 1)
            End If
        Else
            s_GetHostFromURL = "" 'nothing in our var
        End If 'end the if statement
    End Function

    ' by_GetURLDataBin is a function that takes a byte and loads it into a memory
    ' stream. this function uses a privatly declared function along with a few 
    ' lines of code to convert an image returned from a function into a .NET memory
    ' stream usable by GDI+. returns a byte array (unless it errors, in which case
    ' it returns null. passed a url of an image, the function retrieves
    ' the image. the reason i have made a function out of this is that this seemed
    ' the cleanest way possible of allowing you to either only retrieve the binary data
    ' for reasons of your own, or to simply allow you to write a line of code to
    ' load an image directly into the memory stream without bothering about marshal
    ' data or anything. I have to admid i just stole this from KB.
    Public Shared Function by_GetURLDataBin(ByVal sURL As String, Optional ByRef sUserName As String = "", Optional ByRef sPassword As String = "") As Byte()
        Dim srDataGrabber As HttpWebRequest
        Dim stDataStream As Stream = Nothing
        Dim intBytesRead As Integer 'variable that stores the # of imgbytes read from webstream, if = zero then loop is exited
        Dim hrsResponse As HttpWebResponse = Nothing
        Try 'enters error handling
            ' This request keeps the default AllowAutoRedirect, so unlike GetHTTPWebResponse it
            ' follows redirects.
            srDataGrabber = WebRequest.Create(sURL) 'creates webrequest
            ' Credentials are attached only when a user name is given. An empty password is sent
            ' as is.
            If Len(sUserName) > 0 Then
                srDataGrabber.Credentials = New Net.NetworkCredential(sUserName, sPassword)
            End If
            hrsResponse = srDataGrabber.GetResponse() 'Send Request and receive response
            stDataStream = hrsResponse.GetResponseStream() 'gets a string datastream back
            ' VB array bounds are inclusive, so this buffer holds 4097 bytes, and each Read asks
            ' for at most 4096.
            Dim bytChunk(4096) As Byte 'the buffer to read data in 4096 bytes at a time
            Dim msStream As New MemoryStream 'the destination memory stream

            Do 'sets up loop
                intBytesRead = stDataStream.Read(bytChunk, 0, 4096) 'reads next batch of bytes, number is saved in intbytesread and stream is read to bytChunk, offset 0
                If intBytesRead > 0 Then 'before we populate the data, check conditional, if the conditional is greater-than-zero then populate
                    msStream.Write(bytChunk, 0, intBytesRead) ' writes data to the memorystream from bytchunck array, offset is zero, # of imgbytes to read # intByteStream
                End If
            Loop Until intBytesRead = 0 'exits loop when all data is read from webstream

            Return msStream.ToArray 'converts memorystream back to bytearray, returns array and exits sub
        Catch ex As Exception
            ' igLastMsgBoxAnswer holds the last MsgBox answer across calls. Answering No (7) silences every later
            ' failure prompt. Cancel (2) asks for confirmation and then ends the whole program.
            If igLastMsgBoxAnswer <> MsgBoxResult.No Then
                igLastMsgBoxAnswer = MsgBox("[by_GetURLDataBin] Can't download file - Show this message next time?" + vbCrLf + sURL, MsgBoxStyle.YesNoCancel, ex.Message)
                If igLastMsgBoxAnswer = MsgBoxResult.Cancel Then
                    If MsgBox("Are you sure you want to stop and quit?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        End
                    End If
                End If
            End If
        Finally 'regardless of never happens or error is handling section then finally is always invoked as final sub so cleaup is done
            If stDataStream IsNot Nothing Then stDataStream.Close() 'releases conection to data stream if not already done
            If hrsResponse IsNot Nothing Then hrsResponse.Close() 'closes all connections with server
        End Try
        ' Reached only after a failure, because success returns from inside the Try. Callers must
        ' check for Nothing.
        Return Nothing 'returns an empty object reference, the de facto way of exiting the function on error (this is the if it errors and ends up here way of setting return data
    End Function

End Class
