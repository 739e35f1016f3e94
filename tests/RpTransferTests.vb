Imports Xunit

''' <summary>
''' Checks shared members of RpTransfer and a few program classes directly, with no window and no
''' server: the language-text fallback, error objects, XSLT transforms, the completing master and
''' month ranges.
''' </summary>
Public Class RpTransferTests

    <Fact>
    Public Sub LangTextFallsBackWithoutLanguageText()
        ' A file name with no language text gives the fallback sentence with its trailing space;
        ' True as the fifth or the seventh argument gives an empty string, while a non-empty sixth
        ' argument still gives the fallback.
        Assert.Equal("Text is not available in current language. ", RpTransfer.rpLang("NoSuchFile", 99, 1))
        Assert.Equal("", RpTransfer.rpLang("NoSuchFile", 99, 1, 1, True))
        Assert.Equal("", RpTransfer.rpLang("NoSuchFile", 99, 1, 1, False, "", True))
        Assert.Equal("Text is not available in current language. ", RpTransfer.rpLang("NoSuchFile", 99, 1, 1, False, "xx"))
    End Sub

    <Fact>
    Public Sub GeneratedErrorsCarryNumberAndParts()
        Dim objError As CError = RpTransfer.bdGenerateError(963, "descr", "CblvInsMaster", "InstallCustomUpdates", "ref")
        Assert.Equal(963S, objError.Number)
        Assert.Equal("descr", objError.Description)
        Assert.Equal("CblvInsMaster", objError.ClassName)
        Assert.Equal("InstallCustomUpdates", objError.ProcedureName)
        Assert.Equal("ref", objError.Reference)
        objError = RpTransfer.bdGenerateError001("detail")
        Assert.Equal(1S, objError.Number)
        ' The detail is appended after a CrLf to the error's own description, so only the end is
        ' checked.
        Assert.EndsWith(vbCrLf & "detail", objError.Description)
        Assert.Equal(6S, RpTransfer.bdGenerateError006("x").Number)
        Assert.Equal(7S, RpTransfer.bdGenerateError007().Number)
    End Sub

    <Fact>
    Public Sub ErrorTakesOverTheRaisedError()
        Dim objError As New CError
        Try
            Err.Raise(57, "CblvCmpSpecFuns", "bad source")
        Catch
            ' SaveErr runs inside the Catch, while Err still holds the raised error: it takes
            ' number, description and source (as ClassName) from it and the procedure name from
            ' its argument.
            objError.SaveErr("GetTakeFromForSource")
        End Try
        Assert.Equal(57S, objError.Number)
        Assert.Equal("bad source", objError.Description)
        Assert.Equal("CblvCmpSpecFuns", objError.ClassName)
        Assert.Equal("GetTakeFromForSource", objError.ProcedureName)
    End Sub

    <Fact>
    Public Sub TransformsWriteIntoTheOutputDocument()
        Dim objXml As New MSXML2.DOMDocument60
        Dim objXsl As New MSXML2.DOMDocument60
        Dim objOut As New MSXML2.DOMDocument60
        Assert.True(objXml.loadXML("<a><b>x</b></a>"))
        Assert.True(objXsl.loadXML("<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>" &
                                   "<xsl:template match='a'><r><xsl:value-of select='b'/></r></xsl:template></xsl:stylesheet>"))
        RpTransfer.TransformDomToObject(objXml, objXsl, objOut)
        Assert.Equal("r", objOut.documentElement.nodeName)
        Assert.Equal("x", objOut.documentElement.text)
        ' The output document is the source's own document, so the result replaces its content.
        RpTransfer.TransformElemToObject(objXml.documentElement, objXsl, objXml)
        Assert.Equal("r", objXml.documentElement.nodeName)
    End Sub

    <Fact>
    Public Sub CompletingMasterIsTheOneLastCreated()
        Dim objMaster As New CblvCmpMaster
        Assert.Same(objMaster, RpTransfer.rpCompleting)
    End Sub

    <Fact>
    Public Sub MonthRangeEndsOnTheLastDayOfTheMonth()
        Dim objUts As New CToolUtilities
        ' 2024 is a leap year, so February ends on the 29th; a last-day input still gives the
        ' month's first day as the start.
        Assert.Equal("'2024-02-01' AND '2024-02-29'", objUts.GetMonthRange(#2/10/2024#))
        Assert.Equal("'2023-12-01' AND '2023-12-31'", objUts.GetMonthRange(#12/31/2023#))
    End Sub

End Class
