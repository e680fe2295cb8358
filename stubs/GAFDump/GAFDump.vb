' Stand-in for GAFDump.exe, the converter that TA2Spring starts to turn GAF animations into
' bitmaps. Drawing the frames would take the game's palette and a renderer, so it writes one blank
' bitmap <name>.bmp beside every *.gaf in the working folder and prints a line for each.
'   GAFDump -b
Imports System.IO

Module GAFDump
    Sub Main(ByVal args() As String)
        For Each gaf As String In Directory.GetFiles(Directory.GetCurrentDirectory(), "*.gaf")
            Dim bmp As String = Path.ChangeExtension(gaf, ".bmp")
            Using blank As New Drawing.Bitmap(16, 16)
                blank.Save(bmp, Drawing.Imaging.ImageFormat.Bmp)
            End Using
            Console.WriteLine("Wrote " & Path.GetFileName(bmp))
        Next
    End Sub
End Module
