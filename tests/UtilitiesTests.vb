Imports System.Globalization
Imports System.Threading
Imports Xunit

Public Class UtilitiesTests
    Public Sub New()
        ' xUnit builds a new instance for each test, so every test runs with invariant separators,
        ' as in "1,023" and "1.5".
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
    End Sub

    ''' <summary>
    ''' 1536 is 1.5 × 1024, rounded to a whole "2 kB"; 1572864 is 1.5 × 1024², 1073741824 is 1024³
    ''' shown with two decimals, and 1649267441664 is 1.5 × 1024⁴.
    ''' </summary>
    <Theory>
    <InlineData(1023L, "1,023 bytes")>
    <InlineData(1536L, "2 kB")>
    <InlineData(1572864L, "1.5 Megs")>
    <InlineData(1073741824L, "1.00 Gigs")>
    <InlineData(1649267441664L, "1.5 TeraBytes")>
    Public Sub GetFileSizeStringPicksTheUnitOfEachRange(bytes As Long, expected As String)
        Assert.Equal(expected, CS.Utilities.GetFileSizeString(bytes))
    End Sub

    <Fact>
    Public Sub ProgressIsClampedToZeroAndOne()
        ' A single argument is a fraction clamped to 0..1; two arguments are value and total,
        ' giving a whole percent, so 5 of 20 is 25, 30 of 20 is clamped to 100, and a zero total
        ' yields 0.
        Assert.Equal(1D, New CS.Utilities.Progress(1.5D).PercentComplete)
        Assert.Equal(0D, New CS.Utilities.Progress(-0.5D).PercentComplete)
        Assert.Equal(100, New CS.Utilities.Progress(30D, 20D).Progress_ForProgressBar)
        Assert.Equal(0, New CS.Utilities.Progress(-5D, 20D).Progress_ForProgressBar)
        Assert.Equal(0, New CS.Utilities.Progress(5D, 0D).Progress_ForProgressBar)
        Assert.Equal(25, New CS.Utilities.Progress(5D, 20D).Progress_ForProgressBar)
    End Sub

    <Fact>
    Public Sub ProgressStringKeepsZeroToSixDecimals()
        Dim third As New CS.Utilities.Progress(1D, 3D)
        ' One third shows no decimals by default, two when asked, and none again for 7, which is
        ' beyond six.
        Assert.Equal("33 %", third.Progress_String)
        Assert.Equal("33.33 %", third.Progress_String(2))
        Assert.Equal("33 %", third.Progress_String(7))
    End Sub

    <Fact>
    Public Sub GetRemoteFileSizeReadsTheContentLengthOfAHead()
        Dim method As String = Nothing
        Using server As New Server(
            Sub(context)
                ' method is set on the handler's pool thread and checked after the Using block has
                ' closed the server.
                method = context.Request.HttpMethod
                context.Response.ContentLength64 = 96141312
                context.Response.Close()
            End Sub)
            Assert.Equal(96141312L, CS.Utilities.GetRemoteFileSize(server.Url & "chromesetup.msi"))
        End Using
        Assert.Equal("HEAD", method)
        ' FreePort returns a port nothing listens on, so the request fails and GetRemoteFileSize
        ' returns Nothing.
        Assert.Null(CS.Utilities.GetRemoteFileSize("http://127.0.0.1:" & Server.FreePort() & "/chromesetup.msi"))
    End Sub
End Class
