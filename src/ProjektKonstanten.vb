''' <summary>
''' Gathers fixed values: A4 pixel sizes at 200 dpi, file-name fragments and extensions for
''' temporary and OCR images, status texts for document states, log and title texts, bounds of an
''' OCR rectangle and a ladder of tolerances from -0.8 to 2. Most values come from parameterless
''' functions returning literals, so every call yields the same value. File fragments begin with a
''' backslash and are appended straight to a directory. DocState only groups string constants; its
''' private byte field gives the structure the instance member Visual Basic requires.
''' ArchiviertFromPDF and EMailArchiviert share one text, so the status alone cannot tell them
''' apart.
''' </summary>
Public Class ProjektKonstanten

    Public Const DebenuLicenseKey As String = "YOUR_DEBENU_LICENSE_KEY"
    Public Property DB_Name_Stamps As String = "stamps.s3db"
    Public Const DPI As Integer = 200 'Das ist der JPG-Export (nicht Scan!). «A4 210x297mm -> B:1654x2339 
    Public Const PixelWidthA4 As Integer = 1656 'Scanner-Pixel bei 200dpi (einzige Stelle wo ein Standart festgelegt ist!)
    Public Const PixelHeightA4 As Integer = 2339 'Scanner-Pixel bei 200dpi (einzige Stelle wo ein Standart festgelegt ist!)
    Public Const volltexterkennungsteil As Integer = 2
    Public DState As DocState
    Public Structure DocState
        Private platzhalter As Byte
        Public Const ArchiviertFromJPG As String = "Archiviert (vom Scanner kommend)"
        Public Const ArchiviertFromPDF As String = "Archiviert"
        Public Const EMailArchiviert As String = "Archiviert"
        Public Const AltdatenArchiviert As String = "Archiviert (Altdaten importiert)"
        Public Const newVersion As String = "neue Version erstellt"
        Public Const newVersionPostfach As String = "neue Version aus Postfach" 'das unterscheidet, ob nur aus postfach angeschaut und durchsuchbar oder tatächlich über Dokmanager
        Public Const VersionUeberschrieben As String = "Überschrieben"
    End Structure

    Function WriteStep99() As String
        WriteStep99 = "Es ist ein Fehler im aktuellen Step aufgetreten!" + vbCrLf
    End Function

    Function WriteStep98() As String
        WriteStep98 = "--------------------------------------------------------------------------------------------------------------------"
    End Function

    Function WriteStep97() As String
        WriteStep97 = "PostStream - Fehler"
    End Function

    Function WriteStep96() As String
        WriteStep96 = "PostStream - Exception in "
    End Function

    Function WriteStep95() As String
        WriteStep95 = "PostStream"
    End Function

    Function WriteStep94() As String
        WriteStep94 = ">>>>>>>>>>>> Programm gestartet! >>>>>>>>>>>>"
    End Function

    Function WriteStep93() As String
        WriteStep93 = ">>>>>>>>>>>> Programm gestoppt! >>>>>>>>>>>>"
    End Function

    Function WriteStep92() As String
        WriteStep92 = ">>>>>>>>>>>> Programm im Standby! >>>>>>>>>>>>"
    End Function

    Function WriteStep00() As String
        WriteStep00 = "Quell-Verzeichnis überprüfen: "
    End Function

    Function WriteStep01() As String
        WriteStep01 = "Temp-Verzeichnis überprüfen: "
    End Function

    Function WriteStep02() As String
        WriteStep02 = "... Quell-Datei(n) gefunden"
    End Function

    Function WriteStep03() As String
        WriteStep03 = ". PDF-Datei kopieren"
    End Function

    Function joinOutFile() As String
        joinOutFile = "\joinOutFile_"
    End Function

    Function joinOutFormat() As String
        joinOutFormat = ".jpg"
    End Function

    Function pdfFormat() As Integer
        pdfFormat = 25 'Info: Breite in mm
    End Function
    Function spell() As Integer
        spell = 0
    End Function

    Function ocrPartFile1() As String
        ocrPartFile1 = "\ImagePart1.jpg"
    End Function
    Function ocrPartFile2() As String
        ocrPartFile2 = "\ImagePart2.jpg"
    End Function

    Function LernVolltextOCR() As String
        LernVolltextOCR = "\LernVolltextOCR.jpg"
    End Function
    Function CreateDurchsuchbar() As String
        CreateDurchsuchbar = "\CreateDurchsuchbar.pdf"
    End Function

    Function CreateMarkierung() As String
        CreateMarkierung = "\CreateMarkierung.pdf"
    End Function

    Function erlaubt() As String

        erlaubt = "1234567890AaBbCcDdEeFfGgHhIiJjKkLlMmNnOoPpQqRrSsTtUuVvWwXxYyZzÄäÜüÖöß_() "
    End Function

    Function loopPerformance() As Integer
        loopPerformance = 3 'Performance müsste eigentlich höher sein, ist jedoch bei A4 maximal möglich
    End Function

    Function rectangle_oben() As Integer
        rectangle_oben = 1200          'Alle Rectangle-Werte sind für A4 bei 200 dpi
    End Function

    Function rectangle_unten() As Integer
        rectangle_unten = 1300
    End Function
    Function rectangle_links() As Integer
        rectangle_links = 700
    End Function

    Function rectangle_rechts() As Integer
        rectangle_rechts = 1000
    End Function

    Function sourceFormat() As String
        sourceFormat = ".jpg"
    End Function

    Function sourceFormat_tif() As String
        sourceFormat_tif = ".tif"
    End Function

    Function mailFormat() As String
        mailFormat = ".msg"
    End Function


    Function kalibrierungsFormat() As String
        kalibrierungsFormat = ".jpg"
    End Function

    Function kalibrierungsBlatt() As String
        kalibrierungsBlatt = "\Kalibrierungsblatt.jpg"
    End Function

    Function toleranz00() As Double
        toleranz00 = -0.8
    End Function
    Function toleranz01() As Double
        toleranz01 = -0.5
    End Function
    Function toleranz02() As Double
        toleranz02 = -0.2
    End Function
    Function toleranz03() As Double
        toleranz03 = -0.1
    End Function
    Function toleranz04() As Double
        toleranz04 = -0.05
    End Function
    Function toleranz05() As Double
        toleranz05 = 0
    End Function
    Function toleranz06() As Double
        toleranz06 = 0.1
    End Function
    Function toleranz07() As Double
        toleranz07 = 0.2
    End Function
    Function toleranz08() As Double
        toleranz08 = 0.5
    End Function
    Function toleranz09() As Double
        toleranz09 = 1
    End Function
    Function toleranz10() As Double
        toleranz10 = 2
    End Function

End Class
