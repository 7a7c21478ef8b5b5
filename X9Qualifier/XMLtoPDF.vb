Imports System.IO
Imports System.Xml.Xsl

''' <summary>
''' Makes the PDF report: the XML report (x_InputXMLFilename) is transformed with the XSLT format
''' file (x_InputFormatFilename) into formatting objects, which the XSL-FO renderer writes as PDF.
''' </summary>
Public Class XMLtoPDF
    Private VBG As vbax9globals

    Public x_InputXMLFilename As String = ""
    Public x_InputFormatFilename As String = ""

    Public Sub New(ByRef ax9globals As vbax9globals)
        VBG = ax9globals
    End Sub

    ''' <summary>
    ''' Offers the renderer its licence. There is no key to offer, so the renderer refuses and runs
    ''' unlicensed.
    ''' </summary>
    Public Sub EnableXmlPdfLicense()
        FoPdf.FoRenderer.SetLicenseKey("")
    End Sub

    ''' <summary>
    ''' Copies a report template to where the viewer and the renderer read it. The template is
    ''' copied as it is, byte for byte, replacing any earlier copy.
    ''' </summary>
    Public Sub copyWithEncryption(ByVal strSource As String, ByVal strDestination As String)
        File.Copy(strSource, strDestination, True)
    End Sub

    ''' <summary>
    ''' Writes strPdfFilename from the XML report and the format file. Any failure is thrown to the
    ''' caller.
    ''' </summary>
    Public Sub TranslateXMLtoPDF(ByVal strPdfFilename As String)
        Dim oTransform As New XslCompiledTransform()
        Dim oFormattingObjects As New MemoryStream()

        oTransform.Load(x_InputFormatFilename)
        oTransform.Transform(x_InputXMLFilename, Nothing, oFormattingObjects)
        oFormattingObjects.Position = 0
        Using oPdf As FileStream = File.Create(strPdfFilename)
            FoPdf.FoRenderer.Render(oFormattingObjects, oPdf)
        End Using
    End Sub
End Class
