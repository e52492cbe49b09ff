' Reads a tab-separated text file and adds one clsSystemelement per valid line to the current
' variant's element list. Field 0 becomes the name, field 1 goes to the constructor and field 2 is
' the area in square metres. The result is a status string: empty on success, a list of skipped
' line numbers, a notice that the file is missing, or the full text of any other exception.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Klasse zum Einlesen der Systemelemente vom Systemaufbaudiagramm
''' </summary>
Public Class clsImportFromtxtFile
    ''' <summary>
    ''' Funktion zum Importieren von Systemelementen Namen und Fläche aus .txt-Datei
    ''' </summary>
    ''' <param name="Datei">übergeben wird der Pfad zur Datei</param>
    Public Shared Function Import(Datei As String) As String
        Try
            If File.Exists(Datei) = False Then
                Return ("Datei existiert nicht!")
            End If
            Dim Fehlerzeile As New List(Of String)
            ' Elements from lines read before a later exception stay in the list; nothing is
            ' rolled back.
            Using parser As New FileIO.TextFieldParser(Datei, System.Text.Encoding.Default)
                parser.TextFieldType = FieldType.Delimited
                parser.SetDelimiters(vbTab)
                While Not parser.EndOfData
                    ' LineNumber is read before ReadFields because ReadFields moves it on to the
                    ' next line.
                    Dim Zeilennummer As Long = parser.LineNumber
                    Try
                        Dim Zeile As String() = parser.ReadFields()
                        ' A line such as "Dach<TAB>X<TAB>120<TAB>" has four fields and is skipped,
                        ' just like a line that ReadFields itself cannot parse.
                        If Zeile.Length <> 3 Then
                            Throw New MalformedLineException("", Zeilennummer)
                        End If
                        Dim se = New clsSystemelement(Definitionen.FlRWB.Fläche, Zeile(1))
                        ' TryParse uses the current culture, so under a German culture "12,5"
                        ' gives 12.5. Text such as "abc" gives an area of 0.0, and the element is
                        ' still added.
                        If Double.TryParse(Zeile(2), se.Groesse_m2) = False Then
                            se.Groesse_m2 = 0.0
                        End If
                        se.NameElement = Zeile(0)
                        clsSystem.CurrentVariante.SystemelementeListe.Add(se)
                    Catch ex As MalformedLineException
                        ' Only format errors are collected here; any other exception leaves the
                        ' loop and is returned by the outer Catch.
                        Fehlerzeile.Add(CStr(ex.LineNumber))

                    End Try
                End While
            End Using
            If Fehlerzeile.Count > 0 Then
                Return ("Zeilen mit falschem Format übersprungen: " & String.Join(", ", Fehlerzeile))
            End If
            Return ("")
        Catch ex As Exception
            Return (ex.ToString)
        End Try

    End Function
End Class
