' Keeps the program's settings and persists them as XML in WE20.config under the common
' application data folder: recent project paths, registration key, company name and logo, an error
' flag, a kf value and climate values. The constructor only resolves the path and may seed the
' file from a copy in another folder. LoadOptions must be called to fill the properties, and it
' writes the current values through SaveOptions when the file is missing or unreadable. The
' precipitation and pot_evaporation setters replace out-of-range values with defaults and show a
' message box, so loading can stop for user input.
Imports System.IO
Imports System.Security.AccessControl
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Klasse, die die WaBil-Einstellungen in einer XML-Datei verwaltet.
''' </summary>
Public Class clsWABILAOptions
    Public Shared settings As clsWABILAOptions
    Private Const _OptionsFileName As String = "WE20.config"
    Private _PathOptions As String = ""

    ''' <summary>
    ''' Builds CommonApplicationData\company\product\WE20.config from the assembly's company and
    ''' product names, with fixed names when these are Nothing. The folder is created on demand so
    ''' that a later save does not fail for a missing directory.
    ''' </summary>
    Private Shared Function GetVersionIndependentSettingsPath() As String
        Dim commonAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim companyName As String = My.Application.Info.CompanyName
        If companyName Is Nothing Then
            companyName = "TORVENEX" ' Fallback if CompanyName is not set
        End If
        Dim productName As String = My.Application.Info.ProductName
        If productName Is Nothing Then
            productName = "WasserbilanzExpert" ' Fallback if ProductName is not set
        End If
        ' No version in the path to persist settings across updates
        Dim versionIndependentPath As String = IO.Path.Combine(commonAppData, companyName, productName)

        If Not Directory.Exists(versionIndependentPath) Then
            Directory.CreateDirectory(versionIndependentPath)
        End If

        Return IO.Path.Combine(versionIndependentPath, _OptionsFileName)
    End Function

    ''' <summary>
    ''' If nothing exists at the resolved path yet, a WE20.config in the folder that My.Computer
    ''' reports as all-users application data is copied over. Otherwise the file is first created by
    ''' LoadOptions.
    ''' </summary>
    Sub New()
        _PathOptions = GetVersionIndependentSettingsPath()
        If File.Exists(_PathOptions) = False Then
            Dim sourcePath = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData, _OptionsFileName)
            If File.Exists(sourcePath) Then
                File.Copy(sourcePath, _PathOptions, True)
            End If
        End If
    End Sub
    Public Function SaveOptions()
        Dim doc As System.Xml.Linq.XDocument = New System.Xml.Linq.XDocument()
        Dim x0 As System.Xml.Linq.XElement = New System.Xml.Linq.XElement(XName.Get("wabila_options", ""))

        x0.Add("")
        Dim x As System.Xml.Linq.XElement = New System.Xml.Linq.XElement(XName.Get("last_projects", ""))
        ' The attribute is built inside a throwaway <a> literal and taken back out with
        ' FirstAttribute, which gives for example <last_projects number="5">.
        x.Add(<a>
                  <%= New System.Xml.Linq.XAttribute(XName.Get("number", ""), last_projects_number)%>
              </a>.FirstAttribute)

        x.Add("")
        Dim lastProjectsElem As System.Xml.Linq.XElement = x
        ' Each entry of last_projects becomes one <path> child in list order, and LoadOptions
        ' reads them back in that order.
        For Each projectPath In last_projects
            Dim pathElem As XElement = New System.Xml.Linq.XElement(XName.Get("path", ""))
            pathElem.Add(projectPath)
            lastProjectsElem.Add(New System.Xml.Linq.XElement(<a>
                                                                <%= pathElem %>
                                                            </a>.FirstNode))
        Next
        x0.Add(x)

        x = New System.Xml.Linq.XElement(XName.Get("registration_key", ""))
        x.Add(registration_key)
        ' Each setting is built as its own element, embedded in an <a> literal and copied into the
        ' root from FirstNode. The root therefore ends up with flat children such as
        ' <registration_key>…</registration_key>.
        x0.Add(New System.Xml.Linq.XElement(<a>
                                                <%= x %>
                                            </a>.FirstNode))
        x = New System.Xml.Linq.XElement(XName.Get("company_name", ""))
        x.Add(company)
        x0.Add(New System.Xml.Linq.XElement(<a>
                                                <%= x %>
                                            </a>.FirstNode))
        x = New System.Xml.Linq.XElement(XName.Get("company_logo", ""))
        x.Add(company_logo_file)
        x0.Add(New System.Xml.Linq.XElement(<a>
                                                <%= x %>
                                            </a>.FirstNode))
        x = New System.Xml.Linq.XElement(XName.Get("show_errors", ""))
        ' XElement writes a Boolean as "true" or "false", which CBool reads back in LoadOptions.
        x.Add(show_errors)
        x0.Add(New System.Xml.Linq.XElement(<a>
                                                <%= x %>
                                            </a>.FirstNode))
        x = New System.Xml.Linq.XElement(XName.Get("kf_value", ""))
        x.Add(kf_value)
        x0.Add(New System.Xml.Linq.XElement(<a>
                                                <%= x %>
                                            </a>.FirstNode))
        ' Neue Sparte hinzufügen
        x = New System.Xml.Linq.XElement(XName.Get("precipitation", ""))
        x.Add(precipitation)
        x0.Add(New System.Xml.Linq.XElement(<a>
                                                <%= x %>
                                            </a>.FirstNode))
        x = New System.Xml.Linq.XElement(XName.Get("pot_evaporation", ""))
        x.Add(pot_evaporation)
        x0.Add(New System.Xml.Linq.XElement(<a>
                                                <%= x %>
                                            </a>.FirstNode))
        lastProjectsElem = Nothing
        doc.Add(x0)
        ' Overwrites the settings file. There is no Try here, so an I/O error goes to the caller,
        ' or to the Catch in LoadOptions when called from there.
        doc.Save(_PathOptions)
    End Function

    Public Function LoadOptions() As String
        Try
            ' A missing file is not an error: the values currently held by the properties are
            ' written so that the next start finds a file.
            If File.Exists(_PathOptions) = False Then
                SaveOptions()
                Return ""
            End If
            Dim doc As System.Xml.Linq.XDocument = XDocument.Load(_PathOptions)
            ' A missing element yields Nothing, which CInt, Val and CBool turn into 0 or False
            ' without throwing. Text that does not convert throws and ends in the Catch.
            registration_key = doc.<wabila_options>.<registration_key>.Value
            last_projects_number = CInt(doc.<wabila_options>.<last_projects>.@number)
            show_errors = CBool(doc.<wabila_options>.<show_errors>.Value)
            company = doc.<wabila_options>.<company_name>.Value
            ' The backing field is set directly, bypassing the company_logo_file setter, so
            ' loading neither copies the logo again nor asks about overwriting.
            _company_logo_file = doc.<wabila_options>.<company_logo>.Value
            If File.Exists(_company_logo_file) = True Then
                ' Image.FromFile keeps the file locked as long as the image exists. A file that is
                ' no image counts as missing; in the Catch below it would be saved and fail again.
                Try
                    company_logo = Image.FromFile(_company_logo_file)
                Catch ex As OutOfMemoryException
                    company_logo = Nothing
                End Try
            Else
                company_logo = Nothing
            End If
            ' SaveOptions writes numbers invariant ("12.5"), so they are read with Val, not CDbl.
            kf_value = Val(doc.<wabila_options>.<kf_value>.Value)
            ' Neue Werte für die Klimadaten
            Dim precipitationValue As Double = Val(doc.<wabila_options>.<precipitation>.Value)
            Dim potEvaporationValue As Double = Val(doc.<wabila_options>.<pot_evaporation>.Value)

            ' Validate precipitation value
            If precipitationValue < Definitionen.DefaultP_Min Or precipitationValue > Definitionen.DefaultP_Max Then
                ' Out of range, 800 is stored through the precipitation setter, which checks it
                ' once more against the same limits.
                precipitation = 800
                MsgBox("Der Wert für die Niederschlagsmenge liegt außerhalb des zulässigen Bereichs (500-1700 mm). Er wurde auf den Standardwert von 800 mm zurückgesetzt.", MsgBoxStyle.Exclamation, "Ungültiger Wert")
            Else
                precipitation = precipitationValue
            End If

            ' Validate potential evaporation value
            If potEvaporationValue < Definitionen.DefaultETp_Min Or potEvaporationValue > Definitionen.DefaultETp_Max Then
                pot_evaporation = 550
                MsgBox("Der Wert für die potenzielle Verdunstung liegt außerhalb des zulässigen Bereichs (450-700 mm). Er wurde auf den Standardwert von 550 mm zurückgesetzt.", MsgBoxStyle.Exclamation, "Ungültiger Wert")
            Else
                pot_evaporation = potEvaporationValue
            End If
            ' Yields the <last_projects> elements; their descendants are the stored <path>
            ' entries.
            Dim que = From x In doc.<wabila_options>.<last_projects>

            _last_projects = New List(Of String)
            ' A <last_projects> element without children leaves the list empty. Only paths whose
            ' file still exists are kept, so the list shrinks when projects are moved or deleted.
            If que.Descendants.Count > 0 Then 'prüfen, ob es in der Tat eine ältere Version ohne Descendants ist!
                For Each value In que.Descendants
                    Dim v As String = value.Value.ToString
                    If File.Exists(v) = True Then
                        _last_projects.Add(value.Value)
                    End If
                Next
            End If


        Catch ex As Exception
            ' Any read or conversion error lets the in-memory values, including those already
            ' loaded, overwrite the file, and loading then starts again from that rewritten file.
            ' If SaveOptions throws here, the exception leaves this method.
            SaveOptions()
            LoadOptions()
        End Try
    End Function

    Public ReadOnly Property PathOptions As String
        Get
            Return _PathOptions
        End Get
    End Property
    ''' <summary>
    ''' Starts at Definitionen.DefaultP. The setter replaces any value outside
    ''' DefaultP_Min..DefaultP_Max with that default and shows a message.
    ''' </summary>
    Private _precipitation As Double = Definitionen.DefaultP
    Public Property precipitation As Double
        Get
            Return _precipitation
        End Get
        Set(value As Double)
            ' Define minimum and maximum allowable values
            Const minPrecipitation As Double = Definitionen.DefaultP_Min
            ' Because comparisons with NaN are false, a NaN passes the check below and is stored.
            Const maxPrecipitation As Double = Definitionen.DefaultP_Max

            ' Check if value is out of range
            If value < minPrecipitation Or value > maxPrecipitation Then
                MsgBox("Der Wert für die Niederschlagsmenge liegt außerhalb des zulässigen Bereichs (500-1700 mm). Er wurde auf den Standardwert von 800 mm zurückgesetzt.", MsgBoxStyle.Exclamation, "Ungültiger Wert")
                _precipitation = Definitionen.DefaultP ' Reset to default value
            Else
                ' Set the value if it's within the allowed range
                _precipitation = value
            End If
        End Set
    End Property

    Private _pot_evaporation As Double = Definitionen.DefaultETp_value
    Public Property pot_evaporation As Double
        Get
            Return _pot_evaporation
        End Get
        Set(value As Double)
            ' Define minimum and maximum allowable values
            Const minEvaporation As Double = Definitionen.DefaultETp_Min
            Const maxEvaporation As Double = Definitionen.DefaultETp_Max

            ' Check if value is out of range
            If value < minEvaporation Or value > maxEvaporation Then
                MsgBox("Der Wert für die potenzielle Verdunstung liegt außerhalb des zulässigen Bereichs (450-700 mm). Er wurde auf den Standardwert von 550 mm zurückgesetzt.", MsgBoxStyle.Exclamation, "Ungültiger Wert")
                ' As with precipitation, a value above DefaultETp_Max, for example, shows the
                ' message and stores DefaultETp_value instead; a NaN passes the check.
                _pot_evaporation = Definitionen.DefaultETp_value ' Reset to default value
            Else
                ' Set the value if it's within the allowed range
                _pot_evaporation = value
            End If
        End Set
    End Property

    Public Property kf_value As Double = 18.0
    Public Property show_errors As Boolean = False
    ''' <summary>
    ''' This number is written to and read from the file, but this class does not cut last_projects
    ''' to that length.
    ''' </summary>
    Public Property last_projects_number As Integer = 5
    Public Property last_projects As New List(Of String)
    Public Property company_logo As Image = Nothing
    Private _company_logo_file As String = ""
    Public Property company_logo_file As String
        Get
            Return _company_logo_file
        End Get
        Set(value As String)
            ' A new path copies that file into the settings folder under its own name and stores
            ' the copy's path and image. If a file of that name is already there, the user is
            ' asked, and answering No leaves path and image unchanged. Any exception is swallowed,
            ' and steps done before it, such as the copy or the new path, remain.
            Try
                ' Assigning the path already held does nothing, so the stored copy is not copied
                ' onto itself.
                If _company_logo_file <> value Then
                    Dim toSave As New FileInfo(value)
                    Dim option_file As New FileInfo(_PathOptions)
                    Dim copyPath As String = Path.Combine(option_file.DirectoryName, toSave.Name)
                    If File.Exists(copyPath) = True Then
                        If MsgBox("Das Bild existiert bereits im Ordner """ & option_file.DirectoryName & "!" & vbCrLf &
                              "Soll es überschrieben werden?", MsgBoxStyle.YesNo, "Bild bereits vorhanden") = MsgBoxResult.Yes Then
                            toSave.CopyTo(copyPath, True)
                            _company_logo_file = copyPath
                            company_logo = Image.FromFile(_company_logo_file)
                        End If
                    Else
                        toSave.CopyTo(copyPath, True)
                        _company_logo_file = copyPath
                        company_logo = Image.FromFile(_company_logo_file)
                    End If
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property
    Public Property company As String = "Testunternehmen kann in den Optionen geändert werden"
    Public Property registration_key As String = ""

End Class
