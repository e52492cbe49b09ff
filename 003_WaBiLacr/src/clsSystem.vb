Imports WaBiLa_cr.Flaechen
Imports System.IO
Public Class clsSystem
    ''' <summary>
    ''' Shared by every instance: once loaded, the parsed default-parameter document is reused by
    ''' all later projects. It stays Nothing only while the file has not been found.
    ''' </summary>
    Private Shared _defaultParameter As XDocument
    Public Shared ReadOnly Property DefaultParameter As XDocument
        Get
            Return _defaultParameter
        End Get
    End Property
    ''' <summary>
    ''' Reads XML\DefaultParameter.xml under the application directory. If the file is missing, it
    ''' only shows a message box, so DefaultParameter stays Nothing and the next Ini call tries
    ''' again.
    ''' </summary>
    Public Sub LoadDefaultParameter()
        Dim filename = IO.Path.Combine(My.Application.Info.DirectoryPath, "XML", "DefaultParameter.xml")
        If IO.File.Exists(filename) Then
            _defaultParameter = XDocument.Load(filename)
        Else
            MsgBox("Die Datei mit den Standardparametern fehlt!", MsgBoxStyle.Critical, "Fehlende Datei")
        End If
    End Sub
    ''' <summary>
    ''' Builds an empty project. With onlyBaseClass set, it only sets up the error list and the
    ''' default parameters, leaving the variant list and the unbuilt state unset.
    ''' </summary>
    Sub New(Optional onlyBaseClass As Boolean = False)

        Ini(onlyBaseClass)

    End Sub


    ''' <summary>
    ''' Ini must run before LoadFile: it creates ListFehler and loads the default parameters.
    ''' LoadFile then replaces the default variant list and the unbuilt state with the file's
    ''' content.
    ''' </summary>
    Sub New(ByVal Datei As String, Optional onlyBaseClass As Boolean = False)

        FileAndPath = New IO.FileInfo(Datei)

        Ini(onlyBaseClass)
        LoadFile()
    End Sub
    ''' <summary>
    ''' With onlyBaseClass False it starts a fresh project: one unbuilt state with fixed factors,
    ''' holding a single new entry, and one variant named "bebaut". That variant becomes the shared
    ''' CurrentVariante.
    ''' </summary>
    Sub Ini(Optional onlyBaseClass As Boolean = False)
        If Not onlyBaseClass Then
            VariantenListe = New List(Of clsSystemVariante)
            UnbebauterZustand = New clsUnbebauterZustand(Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors)
            ' The list is Shared: drop the entries of the previous project.
            UnbebauterZustand.ListeUnbebauterZustand.Clear()
            UnbebauterZustand.ListeUnbebauterZustand.AddNew()

            VarianteAdd("bebaut")
            ' VarianteAdd appended the only entry, so index 0 is the variant just created.
            CurrentVariante = VariantenListe(0)
        End If
        ListFehler = New List(Of String)

        If _defaultParameter Is Nothing Then
            LoadDefaultParameter()
        End If
    End Sub

    Public Property UnbebauterZustand As clsUnbebauterZustand
    ''' <summary>
    ''' Shared, not per instance: setting it on one project changes the current variant seen by
    ''' every other instance.
    ''' </summary>
    Public Shared Property CurrentVariante As clsSystemVariante

    ''' <summary>
    ''' Single throws if no variant or more than one variant has this ID. The exception is not
    ''' caught here.
    ''' </summary>
    Public Function Variante(ByVal _ID As Integer) As clsSystemVariante
        Return Me.VariantenListe.Where(Function([var]) [var].IDVariante = _ID).Select(Function([var]) [var]).Single
    End Function
    ''' <summary>
    ''' Names are compared with case-sensitive "=" here, while CheckVariantenName treats names
    ''' case-insensitively. Single throws on zero or several exact matches.
    ''' </summary>
    Public Function Variante(ByVal _Name As String) As clsSystemVariante

        Return Me.VariantenListe.Where(Function([var]) [var].NameVariante = _Name).Select(Function([var]) [var]).Single
    End Function

    ''' <summary>
    ''' Draws the next shared ID and makes the name unique, then appends the new variant. It returns
    ''' the name actually used, which can differ from the one passed in. On any exception it shows a
    ''' message box and returns vbNullString.
    ''' </summary>
    Public Overridable Function VarianteAdd(Optional ByRef _Name As String = "bebaut", Optional ByRef VarID As Integer = Nothing) As String
        Try
            VarID = GetID()
            Dim varn = CheckVariantenName(_Name, VarID)
            Me.VariantenListe.Add(New clsSystemVariante(Me, varn, VarID))
            Return varn
        Catch ex As Exception
            MsgBox(ex.Message)
            Return vbNullString
        End Try


    End Function

    ''' <summary>
    ''' Removes the variant only when exactly one variant has this name; otherwise nothing changes.
    ''' Both outcomes return "", and only an exception yields text (its ToString).
    ''' </summary>
    Public Overridable Function VarianteDelete(ByVal _Name As String) As String
        Try
            If VariantenListe.Where(Function([var]) [var].NameVariante = _Name).Select(Function([var]) [var]).Count = 1 Then
                VariantenListe.Remove(VariantenListe.Where(Function([var]) [var].NameVariante = _Name).Select(Function([var]) [var]).Single)
            End If

            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function
    ''' <summary>
    ''' Same rule as the name overload, keyed by IDVariante: zero or duplicate matches leave the
    ''' list untouched.
    ''' </summary>
    Public Overridable Function VarianteDelete(ByVal _ID As Integer) As String
        Try
            If VariantenListe.Where(Function([var]) [var].IDVariante = _ID).Select(Function([var]) [var]).Count = 1 Then
                VariantenListe.Remove(VariantenListe.Where(Function([var]) [var].IDVariante = _ID).Select(Function([var]) [var]).Single)
            End If

            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function
    ''' <summary>
    ''' Maps one system element of the source variant to its copy, so drainage links can be
    ''' redirected from old IDs to new IDs.
    ''' </summary>
    Public Structure ChangeZiel
        Dim OldName As String
        Dim OldID As Integer
        Dim NewName As String
        Dim NewID As Integer
        Sub New(_oldname As String, _oldID As Integer, _newname As String, _newid As Integer)
            Me.OldName = _oldname
            Me.OldID = _oldID
            Me.NewName = _newname
            Me.NewID = _newid
        End Sub
    End Structure
    ''' <summary>
    ''' Creates a new variant and fills it with copies of every system element of variant _ID. It
    ''' then redirects each copy's EntwaessertIn link from the old IDs to the IDs of the copies. It
    ''' returns the final name, or vbNullString after showing a message box on failure.
    ''' </summary>
    Public Overridable Function VarianteCopy(ByVal _ID As Integer, ByVal NewName As String) As String
        Try

            ' NewName is overwritten with the possibly renamed result, so the lookup on the next
            ' line uses the name that was really stored.
            NewName = VarianteAdd(NewName)
            Dim newVar = Variante(NewName)

            ' The copy becomes the shared current variant before any element is created, and it
            ' stays current afterwards.
            CurrentVariante = newVar

            Dim oldVar = Me.VariantenListe.Where(Function([var]) [var].IDVariante = _ID).Select(Function([var]) [var]).Single
            Dim changeList As New List(Of ChangeZiel)

            ' List-change handling is switched off for the bulk copy. Both the success path and
            ' the Catch block switch it back on.
            clsSystemVariante.IgnoreListChanges = True
            For Each sys In oldVar.SystemelementeListe

                newVar.SystemelementeListe.Add(New clsSystemelement(sys, newVar))
                ' The element just added is the last one in the list, so Count - 1 gives its new
                ' name and ID.
                changeList.Add(New ChangeZiel(sys.NameElement, sys.ID,
                                newVar.SystemelementeListe(newVar.SystemelementeListe.Count - 1).NameElement, newVar.SystemelementeListe(newVar.SystemelementeListe.Count - 1).ID))
            Next
            'wir haben die Id s der Einleiter angepasst, nun müssen wir das noch für die Verbindungen ändern
            For Each SE In newVar.SystemelementeListe
                SE.SystemVariante = newVar
                ' Values above 0 are taken as IDs from the source variant. For example, if old
                ' elements 5 and 7 were copied as 12 and 13, a copy draining into 7 now drains
                ' into 13. A target ID missing from changeList makes Single throw, which leads to
                ' the Catch block.
                If SE.EntwaessertIn > 0 Then
                    SE.EntwaessertIn = changeList.Where(Function(ByVal cz As ChangeZiel) cz.OldID = SE.EntwaessertIn).Select(Function(ByVal cz As ChangeZiel) cz.NewID).Single
                End If
            Next
            clsSystemVariante.IgnoreListChanges = False
            oldVar = Nothing

            Return NewName
        Catch ex As Exception
            clsSystemVariante.IgnoreListChanges = False
            MsgBox(ex.Message)
            Return vbNullString
        End Try


    End Function

    Public Overridable Property VariantenListe As List(Of clsSystemVariante)

    ''' <summary>
    ''' start the caluclation process with the first element until all are calculated (they endup with the final element). 
    ''' </summary>
    ''' <returns>error message or "" if no error is encountered during calculation.</returns>
    Overridable Function BerechnungBebauterZustand() As String
        Try
            Dim ergebnisse As String = ""
            For Each var In VariantenListe
                ergebnisse &= var.Calculation
            Next
            _FehlerInBerechnung = ergebnisse
            Return ergebnisse
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function


    ''' <summary>
    ''' Holds the concatenated result of the last successful BerechnungBebauterZustand run, "" until
    ''' then.
    ''' </summary>
    Private _FehlerInBerechnung As String = ""

    Public ReadOnly Property FehlerInBerechnung As String
        Get
            Return _FehlerInBerechnung
        End Get
    End Property

    '------------------------------------------
    '---------------------ID------------------
    '------------------------------------------
    Private Shared Property IDCurVarianten As Integer = 0
    ''' <summary>
    ''' Shared counter across all projects: the first call returns 1, and each call returns one
    ''' more. LoadFile resets the counter to the highest loaded variant ID, so IDs continue above
    ''' it.
    ''' </summary>
    Public Shared Function GetID() As Integer
        IDCurVarianten += 1
        Return IDCurVarianten
    End Function

    ''' <summary>
    ''' schaut nach ob der Variantenname eindeutig ist und ändert ihn falls nötig
    ''' </summary>
    ''' <param name="_Name"></param>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks>legt einen eindeutigen Namen fest</remarks>
    Public Function CheckVariantenName(ByVal _Name As String, ByVal ID As Integer) As String
        ' Existing names are collected once, before the loop. The while loop therefore only
        ' rechecks the growing name against this fixed snapshot.
        Dim _allNames() = VariantenListe.Select(Function([var]) [var].NameVariante).ToArray
        If _allNames.Contains(_Name, StringComparer.InvariantCultureIgnoreCase) Then

            ' The comparison ignores case. With "bebaut" present and ID 3, the input "Bebaut"
            ' becomes "Bebaut (3)". If that name existed too, the result would be "Bebaut (3)
            ' (3)".
            While _allNames.Contains(_Name, StringComparer.InvariantCultureIgnoreCase)
                _Name &= " (" & ID & ")"
            End While
        End If
        Return _Name
    End Function
    Private _Name As String = "Projektname"
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            ' Names longer than 50 characters are cut to their first 50 characters. A 60-character
            ' value keeps only characters 1 to 50.
            If value.Length > 50 Then
                value = value.Substring(0, 50)
            End If
            _Name = value

        End Set
    End Property
    Public Property FileAndPath As FileInfo

    ''' <summary>
    ''' Set False when Save finds no file, and True after a successful Save or LoadFile.
    ''' </summary>
    Public Property IsProjectSaved As Boolean = True

    Public Property IsWABILA_AM As Boolean = False
    ''' <summary>
    ''' Projekt als xml-File speichern
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Das Speichern beschränkt sich auf das Nötigste!
    ''' </remarks>
    Public Overridable Function Save(ListeDerVarianten As IEnumerable(Of clsSystemVariante)) As String

        Try
            If IsNothing(FileAndPath) Then
                IsProjectSaved = False
                Return "Nicht gespeichert, da keine Datei angegeben wurde!"
            End If


            Dim UnbebauteBerechnungsMethode = UnbebauterZustand

            Dim xdoc As New XDocument
            Dim System As XElement
            Dim UnbebauteFlächen As XElement
            Dim Variantenliste As XElement

            Dim xel As XElement
            xel = <System xmlns="WaBiLa">
                      <WABILA_Version xmlns="WaBiLa"><%= My.Application.Info.Version %></WABILA_Version>
                      <FileAndPath><%= FileAndPath.FullName %></FileAndPath>
                      <Name><%= Me.Name %></Name>
                  </System>

            System = xel

            'bevor wir das allgemein machen, alle die Eindeutig Groesse nur im ListeUnbebauterZustand haben abhandeln
            If UnbebauteBerechnungsMethode.BerechnungsMethodeBilanz = Definitionen.BerechnungUnbebauterZustand.ListeFlächen Then

                'Unbebaute FLäche in Systembeschreibung eintragen
                xel = <unbebauterZustandListe xmlns="WaBiLa" Berechnungsverfahren=<%= UnbebauteBerechnungsMethode.BerechnungsMethodeBilanz.ToString %>></unbebauterZustandListe>
                UnbebauteFlächen = xel

                For Each unbeb In UnbebauteBerechnungsMethode.ListeUnbebauterZustand

                    With unbeb
                        Dim unbebElement = <unbebauterZustand xmlns="WaBiLa"
                                     Groesse_m2=<%= .Groesse_m2 %>
                                     Berechnungsverfahren=<%= .BerechnungsMethodeBilanz.ToString %>
                                     Name=<%= .Name %>
                                     ID_unbebauterZustand=<%= .ID %>>
                                     <Parameter>
                                         <Par ID="1" Name="Niederschlag_mm" Wert=<%= .Niederschlag_mm %> Min="" Max=""></Par>
                                         <Par ID="2" Name="Verdunstung_mm_pot" Wert=<%= .Verdunstung_mm_pot %> Min="" Max=""></Par>
                                         <Par ID="3" Name="kfWert_ms" Wert=<%= .kfWert_mmh %> Min="" Max=""></Par>
                                         <Par ID="4" Name="Abfluss_mm" Wert=<%= .FixedAbfluss %> Min="" Max=""></Par>
                                         <Par ID="5" Name="GWN_mm" Wert=<%= .FixedGWN %> Min="" Max=""></Par>
                                         <Par ID="6" Name="Verdunstung_mm" Wert=<%= .FixedVerdunstung %> Min="" Max=""></Par>
                                         <Par ID="7" Name="GWFlurBeschreibung" Wert=<%= .GWNeuData.GWNeuData.GWFlurBeschreibung %> Min="" Max=""></Par>
                                         <Par ID="8" Name="GWFlurabstand_m" Wert=<%= .GWNeuData.GWNeuData.GWFlurabstand_m %> Min="" Max=""></Par>
                                         <Par ID="9" Name="ReliefBeschreibung" Wert=<%= .GWNeuData.GWNeuData.ReliefBeschreibung %> Min="" Max=""></Par>
                                         <Par ID="10" Name="ReliefEnergie_mkm2" Wert=<%= .GWNeuData.GWNeuData.ReliefEnergie_mkm2 %> Min="" Max=""></Par>
                                         <Par ID="11" Name="BodenBeschreibung" Wert=<%= .GWNeuData.GWNeuData.BodenBeschreibung %> Min="" Max=""></Par>
                                         <Par ID="12" Name="NutzungBeschreibung" Wert=<%= .GWNeuData.GWNeuData.NutzungBeschreibung %> Min="" Max=""></Par>
                                     </Parameter>
                                 </unbebauterZustand>
                        xel = unbebElement
                        UnbebauteFlächen.Add(xel)
                    End With
                Next
                System.Add(UnbebauteFlächen)

            Else
                ' Par IDs 1 to 12 are fixed positions that ImportUnbebauterZustand maps back to
                ' properties by number, so their order and numbering must stay in step with that
                ' method.
                xel = <unbebauterZustandListe xmlns="WaBiLa" Berechnungsverfahren=<%= UnbebauteBerechnungsMethode.BerechnungsMethodeBilanz.ToString %>>
                          <unbebauterZustand
                              Groesse_m2=<%= UnbebauteBerechnungsMethode.Groesse_m2 %>
                              Berechnungsverfahren=<%= UnbebauteBerechnungsMethode.BerechnungsMethodeBilanz.ToString %>
                              Name=<%= UnbebauteBerechnungsMethode.Name %>
                              ID_unbebauterZustand=<%= UnbebauteBerechnungsMethode.ID %>>
                              <Parameter>
                                  <Par ID="1" Name="Niederschlag_mm" Wert=<%= UnbebauteBerechnungsMethode.Niederschlag_mm %> Min="" Max=""></Par>
                                  <Par ID="2" Name="Verdunstung_mm_pot" Wert=<%= UnbebauteBerechnungsMethode.Verdunstung_mm_pot %> Min="" Max=""></Par>
                                  <Par ID="3" Name="kfWert_ms" Wert=<%= UnbebauteBerechnungsMethode.kfWert_mmh %> Min="" Max=""></Par>
                                  <Par ID="4" Name="Abfluss_mm" Wert=<%= UnbebauteBerechnungsMethode.FixedAbfluss %> Min="" Max=""></Par>
                                  <Par ID="5" Name="GWN_mm" Wert=<%= UnbebauteBerechnungsMethode.FixedGWN %> Min="" Max=""></Par>
                                  <Par ID="6" Name="Verdunstung_mm" Wert=<%= UnbebauteBerechnungsMethode.FixedVerdunstung %> Min="" Max=""></Par>
                                  <Par ID="7" Name="GWFlurBeschreibung" Wert=<%= UnbebauteBerechnungsMethode.GWNeuData.GWNeuData.GWFlurBeschreibung %> Min="" Max=""></Par>
                                  <Par ID="8" Name="GWFlurabstand_m" Wert=<%= UnbebauteBerechnungsMethode.GWNeuData.GWNeuData.GWFlurabstand_m %> Min="" Max=""></Par>
                                  <Par ID="9" Name="ReliefBeschreibung" Wert=<%= UnbebauteBerechnungsMethode.GWNeuData.GWNeuData.ReliefBeschreibung %> Min="" Max=""></Par>
                                  <Par ID="10" Name="ReliefEnergie_mkm2" Wert=<%= UnbebauteBerechnungsMethode.GWNeuData.GWNeuData.ReliefEnergie_mkm2 %> Min="" Max=""></Par>
                                  <Par ID="11" Name="BodenBeschreibung" Wert=<%= UnbebauteBerechnungsMethode.GWNeuData.GWNeuData.BodenBeschreibung %> Min="" Max=""></Par>
                                  <Par ID="12" Name="NutzungBeschreibung" Wert=<%= UnbebauteBerechnungsMethode.GWNeuData.GWNeuData.NutzungBeschreibung %> Min="" Max=""></Par>
                              </Parameter>
                          </unbebauterZustand>
                      </unbebauterZustandListe>

                UnbebauteFlächen = xel
                System.Add(UnbebauteFlächen)
            End If


            'Die Varianten eintragen
            xel = <VariantenListe xmlns="WaBiLa"></VariantenListe>
            Variantenliste = xel

            For Each var In ListeDerVarianten
                xel = <Variante xmlns="WaBiLa" ID=<%= var.IDVariante %> Name=<%= var.NameVariante %>></Variante>
                Dim VariantenElement = xel

                xel = <SystemelementeListe xmlns="WaBiLa"></SystemelementeListe>
                Dim SEListe = xel
                ' Pos is a 1-based index in list order. LoadFile sorts by it to restore the
                ' element order.
                Dim count As Integer = 1
                For Each systemel In var.SystemelementeListe

                    xel = <Parameter xmlns="WaBiLa"></Parameter>
                    Dim listeParameter = xel

                    ' Parameter IDs restart at 1 for each system element and follow the order of
                    ' systemel.Parameter.
                    Dim cx As Integer = 1
                    For Each Parameter In systemel.Parameter

                        xel = <Par xmlns="WaBiLa" ID=<%= cx %> Name=<%= Parameter.Name %> Wert=<%= Parameter.Wert %> Min=<%= Parameter.Min %> Max=<%= Parameter.Max %>></Par>
                        listeParameter.Add(xel)
                        cx += 1
                    Next

                    xel = <Systemelement xmlns="WaBiLa"
                              ID=<%= systemel.ID %>
                              Pos=<%= count %>
                              Name=<%= systemel.NameElement %>
                              ElementName=<%= systemel.ElementTyp %>
                              Typ=<%= systemel.ObjektTyp.ToString %>
                              EntwaessertIn=<%= systemel.EntwaessertIn %>
                              Groesse_m2=<%= systemel.Groesse_m2 %>
                              ID_unbebauterZustand=<%= systemel.ID_unbebauterZustand %>
                              AnteilFlaeche=<%= systemel.AnteilFlaeche %>
                              Gebiet=<%= systemel.Gebiet %>></Systemelement>
                    Dim SE = xel
                    SE.Add(listeParameter)
                    SEListe.Add(SE)
                    count += 1
                Next

                VariantenElement.Add(SEListe)
                Variantenliste.Add(VariantenElement)
            Next
            System.Add(Variantenliste)

            xel = <WaBiLa xmlns="WaBiLa"></WaBiLa>
            Dim doc = xel


            doc.Add(System)
            xdoc.Add(doc)

            ' XDocument.Save overwrites any existing file at this path.
            xdoc.Save(FileAndPath.FullName)

            UnbebauteBerechnungsMethode = Nothing
            IsProjectSaved = True

            Return ""
        Catch ex As Exception
            AddError(ex)
            Return ex.Message
        End Try


    End Function

    ''' <summary>
    ''' Rebuilds the project from FileAndPath: name, unbuilt state, variants in ID order, and each
    ''' variant's elements in Pos order. It then raises the variant and element ID counters above
    ''' the loaded IDs. It returns "" on success, a message when no WABILA_Version element exists,
    ''' or an exception message; list-change handling is always switched back on.
    ''' </summary>
    Public Overridable Function LoadFile() As String

        Try
            Dim xdoc As XDocument = XDocument.Load(FileAndPath.FullName)

            Dim versionen = From vs In xdoc.Descendants(XName.Get("WABILA_Version", "WaBiLa"))
                            Select vs
            Dim V As Integer()
            If versionen.Count = 0 Then Return "Die Datei kann von dieser WABILA-version nicht mehr geladen werden!"
            ' The version text is split at "." and each part converted with CInt, so a part that
            ' is not numeric throws and ends in the Catch block.
            V = Array.ConvertAll(versionen(0).Value.ToString.Split("."c), Function(st As String) CInt(st))

            ' Single requires exactly one WaBiLa root; the Name setter then applies its
            ' 50-character cut.
            Me.Name = (From xel In xdoc.Elements(XName.Get("WaBiLa", "WaBiLa"))
                       Select xel.Elements(XName.Get("System", "WaBiLa")).Elements(XName.Get("Name", "WaBiLa")).Value).Single

            'load the UnbebauteFlächen
            Dim buz As Definitionen.BerechnungUnbebauterZustand = Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors
            ' If the Berechnungsverfahren attribute cannot be parsed, buz keeps the fixed-factors
            ' default. Single throws unless exactly one unbebauterZustandListe exists.
            [Enum].TryParse(Of Definitionen.BerechnungUnbebauterZustand)((From xel In xdoc.Descendants(XName.Get("unbebauterZustandListe", "WaBiLa"))
                        Select xel.@Berechnungsverfahren).Single, buz)

            'Unbebaute FLächen vorbereiten
            UnbebauterZustand = New clsUnbebauterZustand(buz)

            ' Single-area methods expect exactly one unbebauterZustand element, since Single
            ' throws otherwise. ListeFlächen imports all of them, replacing the list entries left
            ' by Ini.
            Select Case buz
                Case Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors, Definitionen.BerechnungUnbebauterZustand.EineFläche_GWNeu

                    Dim unbebElement As XElement = (From xel In xdoc.Descendants(XName.Get("unbebauterZustand", "WaBiLa"))
                                           Select xel).Single

                    ' The import replaces the object created just above, so the division factors
                    ' are computed on the imported values.
                    _UnbebauterZustand = Me.ImportUnbebauterZustand(unbebElement)
                    _UnbebauterZustand.CalculateAufteilungsfaktoren()
                Case Definitionen.BerechnungUnbebauterZustand.ListeFlächen
                    Dim unbebElemente As IEnumerable(Of XElement) = From xel In xdoc.Descendants(XName.Get("unbebauterZustand", "WaBiLa"))
                                                          Select xel
                    _UnbebauterZustand.ListeUnbebauterZustand.Clear()
                    For Each x In unbebElemente
                        _UnbebauterZustand.ListeUnbebauterZustand.Add(ImportUnbebauterZustand(x))
                    Next
            End Select

            Dim liste As List(Of XElement)

            clsSystemVariante.IgnoreListChanges = True
            Me.VariantenListe = New List(Of clsSystemVariante)
            ' Variants are sorted numerically by their ID attribute, so the file's element order
            ' does not matter.
            liste = (From xel In xdoc.Descendants(XName.Get("VariantenListe", "WaBiLa")).Elements(XName.Get("Variante", "WaBiLa"))
                     Select xel).OrderBy(Function(vari) CInt(vari.@ID)).ToList

            For Each xel In liste
                Dim NeueVariante = New clsSystemVariante(Me, xel.@Name, CInt(xel.@ID))
                ' Each variant is made current before its elements are built. After the loop the
                ' last variant loaded, the one with the highest ID, stays current.
                CurrentVariante = NeueVariante

                'add a new element to the system
                Dim SystemElementeListe = From ses As XElement In xel.Elements(XName.Get("SystemelementeListe", "WaBiLa")).Elements(XName.Get("Systemelement", "WaBiLa"))
                                          Select ses

                ' Sorting by Pos restores the order Save wrote, even if the XML elements were
                ' reordered.
                Dim ListSorted As List(Of XElement) = SystemElementeListe.OrderBy(Function(sel) CInt(sel.@Pos)).ToList

                For Each ses In ListSorted
                    NeueVariante.SystemelementeListe.Add(New clsSystemelement(ses, NeueVariante))
                Next

                'überprüfen, ob überall Elemente stehen (checken, ob alle Positionen besetzt sind)
                Dim listNothings As New List(Of Integer)
                For i = 0 To NeueVariante.SystemelementeListe.Count - 1
                    If IsNothing(NeueVariante.SystemelementeListe(i)) Then
                        listNothings.Add(i)
                    End If
                Next

                ' Removal runs from the highest index down so earlier indexes stay valid. With
                ' Nothing at 1 and 3, index 3 is removed first, then 1.
                For i = listNothings.Count - 1 To 0 Step -1
                    NeueVariante.SystemelementeListe.RemoveAt(listNothings(i))
                Next

                Me.VariantenListe.Add(NeueVariante)
                NeueVariante = Nothing
            Next

            'to be capable of morphing between subclasses of system, we may need to change the systemVariante of the elements
            For Each var In VariantenListe
                For Each sys In var.SystemelementeListe
                    If IsNothing(sys) Then
                        Continue For
                    End If
                    sys.SystemVariante = var
                Next
            Next

            ' Max takes the highest loaded variant ID, so the next GetID call returns one above
            ' it. For example, IDs 1, 2 and 5 give 6 next.
            IDCurVarianten = (From vari As clsSystemVariante In Me.VariantenListe
                              Select vari.IDVariante).Max

            'get all ids of g systemElements and make sure that the next element addition does NOT use
            'any of those -> failsafe
            Dim listids As New List(Of Integer)
            For Each var In VariantenListe
                For Each sys In var.SystemelementeListe
                    listids.Add(sys.ID)
                Next
            Next
            If listids.Count <> 0 Then clsSystemelement.SetID(listids.Max)

            IsProjectSaved = True

            clsSystemVariante.IgnoreListChanges = False

            Return ""
        Catch ex As Exception
            clsSystemVariante.IgnoreListChanges = False
            AddError(ex)
            Return ex.Message
        End Try


    End Function


    ''' <summary>
    ''' Builds one unbuilt-state object from an unbebauterZustand element. The method falls back to
    ''' fixed factors when the attribute does not parse. Val reads numbers with "." as decimal
    ''' separator and yields 0 for text that is not numeric: "12.5" gives 12.5, "" gives 0.
    ''' </summary>
    Private Function ImportUnbebauterZustand(unbeb As XElement) As clsUnbebauterZustand

        Dim buz As Definitionen.BerechnungUnbebauterZustand = Definitionen.BerechnungUnbebauterZustand.EineFläche_fixedFactors

        [Enum].TryParse(Of Definitionen.BerechnungUnbebauterZustand)(unbeb.@Berechnungsverfahren, buz)

        Dim ubz = New clsUnbebauterZustand(buz)

        ubz.Groesse_m2 = Val(unbeb.@Groesse_m2)

        ' Save writes the object's ID into this attribute, and it is read back into
        ' ID_unbebauterZustand here.
        ubz.ID_unbebauterZustand = CInt(Val(unbeb.@ID_unbebauterZustand))

        ubz.Name = unbeb.@Name

        Dim ParameterListe As IEnumerable(Of XElement) = From xel In unbeb.Elements(XName.Get("Parameter", "WaBiLa")).Elements(XName.Get("Par", "WaBiLa"))
                                             Select xel

        'angepasst, dass alte und neue Bezeichnungen verwendet werden können
        For Each par In ParameterListe.OrderBy(Function(xel) CInt(xel.@ID)).ToList
            ' Values are assigned by the numeric Par ID, not by the Name attribute. Unknown IDs
            ' are skipped, and missing IDs leave the value the constructor set.
            Select Case CInt(par.@ID)
                Case 1
                    ubz.Niederschlag_mm = Val(par.@Wert)
                Case 2
                    ubz.Verdunstung_mm_pot = Val(par.@Wert)
                Case 3
                    ubz.kfWert_mmh = Val(par.@Wert)
                Case 4
                    ubz.Abfluss_mm = Val(par.@Wert)
                Case 5
                    ubz.GWN_mm = Val(par.@Wert)
                Case 6
                    ubz.Verdunstung_mm = Val(par.@Wert)

                Case 7
                    ' IDs 7, 9, 11 and 12 are descriptions and keep the raw text; the others go
                    ' through Val.
                    ubz.GWNeuData.GWNeuData.GWFlurBeschreibung = par.@Wert
                Case 8
                    ubz.GWNeuData.GWNeuData.GWFlurabstand_m = Val(par.@Wert)
                Case 9
                    ubz.GWNeuData.GWNeuData.ReliefBeschreibung = par.@Wert
                Case 10
                    ubz.GWNeuData.GWNeuData.ReliefEnergie_mkm2 = Val(par.@Wert)
                Case 11
                    ubz.GWNeuData.GWNeuData.BodenBeschreibung = par.@Wert
                Case 12
                    ubz.GWNeuData.GWNeuData.NutzungBeschreibung = par.@Wert
            End Select

        Next

        Return ubz

    End Function


    Public Shared Property ListFehler As List(Of String)

    ''' <summary>
    ''' Shows the full exception text, including the stack trace, in a message box. A failure while
    ''' showing it is reported through a second message box. ListFehler is not changed.
    ''' </summary>
    Public Shared Function AddError(ByVal err As Exception) As String
        Try

            MsgBox(err.ToString)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function
    ''' <summary>
    ''' Reports on all variants of this project.
    ''' </summary>
    Public Overridable Function WarnungenUndFehler() As String
        Return WarnungenUndFehler(VariantenListe)
    End Function
    ''' <summary>
    ''' Always starts with the "Fehlermeldungen:" header, so an error-free project returns just that
    ''' header. Only variants with at least one element message get a section.
    ''' </summary>
    Public Overridable Function WarnungenUndFehler(ByVal ListeDerSystemVarianten As IEnumerable(Of clsSystemVariante)) As String

        Dim Fehler As String = "Fehlermeldungen:"

        Dim fehlerFehlermeldung As String = ""
        Dim fehlerCount As Integer = 0
        For Each syva In ListeDerSystemVarianten
            fehlerFehlermeldung = ""
            ' The counter restarts per variant. Two faulty elements in one variant appear as "ID
            ' 1:" and "ID 2:", not with their element IDs.
            fehlerCount = 0
            For Each sys In syva.SystemelementeListe
                If sys.Fehlermeldung <> "" Then
                    fehlerCount += 1
                    fehlerFehlermeldung &= "ID " & fehlerCount & ":" & sys.NameElement & " " & sys.Fehlermeldung & vbCrLf
                End If
            Next

            If fehlerFehlermeldung <> "" Then
                Fehler &= vbCrLf & "Variante: " & syva.NameVariante & vbCrLf
                Fehler &= fehlerFehlermeldung
            End If
        Next
        Return Fehler
    End Function
    ''' <summary>
    ''' Overwrites kfWert_mmh of every system element in the given variants with newValue; the
    ''' unbuilt state keeps its own value. It returns "" on success, or the exception text if an
    ''' assignment throws part way, in which case earlier elements keep the new value.
    ''' </summary>
    Public Overridable Function ModifykfValues(ByVal newValue As Double, ByVal ListeDerVarianten As IEnumerable(Of clsSystemVariante)) As String

        Try
            For Each vari In ListeDerVarianten
                For Each sys In vari.SystemelementeListe
                    sys.kfWert_mmh = newValue
                Next
            Next
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try
    End Function
End Class
