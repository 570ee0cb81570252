' Checks an EDEXML file in two stages and records the outcome as EdexLog entries. Controleer
' clears the log and flags and runs IsWellFormed_EdexML; it runs IsValid_EdexML only if the first
' check passes and the Valid level was asked for. Each stage adds a start entry, one entry per
' error and a stop entry. An error is tagged with the section it falls in by comparing its line
' with the lines of the school, groepen, leerlingen and leerkrachten start tags. Schemas are
' loaded through EdexMLResolver, which serves every requested schema file from the zip held by
' EdexMLSchema.
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema


''' <summary>
''' Resolves any URI by the file name at the end of its path alone, so the folder in the URI plays
''' no part and the entry of that name in the schema zip is returned.
''' </summary>
Public Class EdexMLResolver
    Inherits XmlResolver

    Public Overrides WriteOnly Property Credentials() As System.Net.ICredentials
        Set(ByVal Value As System.Net.ICredentials)
            ' Credentials can't be set; any attempt throws NotSupportedException.
            Throw New NotSupportedException
        End Set
    End Property

    Public Overloads Overrides Function GetEntity(ByVal absoluteUri As Uri, ByVal role As String, ByVal ofObjectToReturn As Type) As Object

        Dim edexMLSchemaFilename As String = System.IO.Path.GetFileName(absoluteUri.AbsolutePath)
        Try
            Return New System.IO.MemoryStream(EdexMLSchema.Unzip(edexMLSchemaFilename).ZippedItems(edexMLSchemaFilename).GetByteContent)
        Catch ex As Exception
            ' Any failure while unzipping or looking up the entry is reported as a
            ' FileNotFoundException naming the requested file.
            Throw New System.IO.FileNotFoundException(Nothing, edexMLSchemaFilename)
        End Try

    End Function
End Class

Public Class EdexMLValidator

    Private _ExceptionMessage As String
    Private _EDEXLogCollection As New EdexLogCollection
    Private _strXmlFile As String

    Private _IsWellFormed As Boolean
    Private _IsValid As Boolean

    Public ReadOnly Property ExceptionMessage() As String
        Get
            Return Me._ExceptionMessage
        End Get
    End Property
    Public ReadOnly Property EDEXLogCollection() As EdexLogCollection
        Get
            Return Me._EDEXLogCollection
        End Get
    End Property
    Public Property XmlFile() As String
        Get
            Return _strXmlFile
        End Get
        Set(ByVal Value As String)
            _strXmlFile = Value
        End Set
    End Property
    Public ReadOnly Property IsWellFormed() As Boolean
        Get
            Return Me._IsWellFormed
        End Get
    End Property
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return Me._IsValid
        End Get
    End Property


    Public Enum ControleNiveau
        WellFormed = 1
        Valid = 2
    End Enum

    ''' <summary>
    ''' Sets the file and runs both checks, so the result is True only when the file is both
    ''' well-formed and valid.
    ''' </summary>
    Public Function Controleer(ByVal edexmlBestand As String) As Boolean

        Me._strXmlFile = edexmlBestand
        Return Controleer(ControleNiveau.Valid)

    End Function

    ''' <summary>
    ''' Each call starts from an empty log with both flags False, so results never carry over from
    ''' an earlier file. Level WellFormed (1) runs only the first check, and Valid (2) passes both
    ''' comparisons and runs both. An exception that escapes the checks is swallowed, and the
    ''' function then returns False, its default value.
    ''' </summary>
    Public Function Controleer(ByVal Niveau As ControleNiveau) As Boolean

        Try

            Me._EDEXLogCollection.Clear()
            Me._IsWellFormed = False
            Me._IsValid = False

            If Niveau >= ControleNiveau.WellFormed Then
                If Not Me.IsWellFormed_EdexML() Then
                    Return False
                End If
            End If

            If Niveau >= ControleNiveau.Valid Then
                If Not Me.IsValid_EdexML() Then
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception


        End Try

    End Function

    ''' <summary>
    ''' These are the 1-based lines where the section start tags were found, or 0 when a tag is
    ''' absent. They decide which table an error is logged under.
    ''' </summary>
    Private regelSchool As Integer
    Private regelGroepen As Integer
    Private regelLeerlingen As Integer
    Private regelLeerkrachten As Integer

    Private Sub GetRegelNrElementen()
        Dim file As New StreamReader(_strXmlFile)
        Dim xmlText As String = file.ReadToEnd
        file.Close()
        Me.regelSchool = GetRegelNrElement(xmlText, "school")
        Me.regelGroepen = GetRegelNrElement(xmlText, "groepen")
        Me.regelLeerlingen = GetRegelNrElement(xmlText, "leerlingen")
        Me.regelLeerkrachten = GetRegelNrElement(xmlText, "leerkrachten")
    End Sub

    Private Function GetRegelNrElement(ByVal xmlText As String, ByVal element As String) As Integer
        Dim index As Integer = xmlText.IndexOf(String.Format("<{0}>", element))

        If index = -1 Then Return 0

        Return xmlText.Substring(0, index).Split(ControlChars.Lf).Length
    End Function

    Public Function IsWellFormed_EdexML() As Boolean

        Me._ExceptionMessage = ""
        Me._IsWellFormed = False

        Try
            ' Reading errors are ignored, and the section lines then keep the values from the
            ' previous call, which are 0 on a new instance.
            GetRegelNrElementen()
        Catch ex As Exception
        End Try
        Me._EDEXLogCollection.Add( _
                                    New EdexLog( _
                                                EdexLog.EDEXLogEnum.StartWellFormed, _
                                                EdexLog.EDEXTabelEnum.Onbekend, _
                                                0, _
                                                0, _
                                                "[" & Format(DateTime.Now, Algemeen.LvsDbDatumTijdFormaat) & "]" _
                                               ) _
                                  )

        Dim xmlDoc As New XmlDocument
        ' With no resolver, Load fetches no external DTDs or entities, so only the document's own
        ' syntax is checked.
        xmlDoc.XmlResolver = Nothing
        Try
            xmlDoc.Load(_strXmlFile)
            Me._IsWellFormed = True
        Catch ex As XmlException
            Me._ExceptionMessage = Me.CleanExceptionMessage(ex.Message)

            Dim tabel As EdexLog.EDEXTabelEnum
            If regelLeerkrachten > 0 AndAlso ex.LineNumber > regelLeerkrachten Then
                tabel = EdexLog.EDEXTabelEnum.Leerkracht
            ElseIf regelLeerlingen > 0 AndAlso ex.LineNumber > regelLeerlingen Then
                tabel = EdexLog.EDEXTabelEnum.Leerling
            ElseIf regelGroepen > 0 AndAlso ex.LineNumber > regelGroepen Then
                tabel = EdexLog.EDEXTabelEnum.Groep
            ElseIf regelSchool > 0 AndAlso ex.LineNumber > regelSchool Then
                tabel = EdexLog.EDEXTabelEnum.School
            Else
                tabel = EdexLog.EDEXTabelEnum.Onbekend
            End If

            Me._EDEXLogCollection.Add( _
                                        New EdexLog( _
                                                    EdexLog.EDEXLogEnum.XmlSyntax, _
                                                    tabel, _
                                                    ex.LineNumber, _
                                                    ex.LinePosition, _
                                                    Me._ExceptionMessage _
                                                   ) _
                                      )

            Me._IsWellFormed = False
        End Try

        Me._EDEXLogCollection.Add( _
                                    New EdexLog( _
                                                EdexLog.EDEXLogEnum.StopWellFormed, _
                                                EdexLog.EDEXTabelEnum.Onbekend, _
                                                0, _
                                                0, _
                                                "[" & Format(DateTime.Now, Algemeen.LvsDbDatumTijdFormaat) & "]" _
                                               ) _
                                  )

        Return Me._IsWellFormed

    End Function

    Public Function IsValid_EdexML() As Boolean

        Me._ExceptionMessage = ""
        Me._IsValid = False

        Dim edexSchemaResolver As EdexMLResolver
        Dim schemaReader As XmlTextReader
        Dim xmlReader As XmlTextReader
        Dim validator As XmlValidatingReader

        Try
            GetRegelNrElementen()
        Catch ex As Exception
        End Try

        Me._EDEXLogCollection.Add( _
                                      New EdexLog( _
                                                  EdexLog.EDEXLogEnum.StartValidation, _
                                                  EdexLog.EDEXTabelEnum.Onbekend, _
                                                  0, _
                                                  0, _
                                                  "[" & Format(DateTime.Now, Algemeen.LvsDbDatumTijdFormaat) & "]" _
                                                 ) _
                                    )

        xmlReader = New XmlTextReader(_strXmlFile) With {.Normalization = True}
        validator = New XmlValidatingReader(xmlReader)

        edexSchemaResolver = New EdexMLResolver
        ' The reader fetches this name through EdexMLResolver, which uses only the file name, so
        ' the main schema and each schema it includes come from the zip.
        schemaReader = New XmlTextReader("EDEXML.structuur.xsd") With {.XmlResolver = edexSchemaResolver}
        ' With a Nothing namespace, the targetNamespace declared in the schema itself is used.
        validator.Schemas.Add(Nothing, schemaReader, edexSchemaResolver)

        IsNotValid = False
        ' With a handler attached, schema errors are passed to it and reading goes on, so every
        ' schema error in the file is logged; syntax errors still throw.
        AddHandler validator.ValidationEventHandler, AddressOf XmlValidatingReader_ValidationEventHandler
        validator.ValidationType = ValidationType.Schema

        ' An exception that ends reading early is not logged, but it makes the file invalid as
        ' the errors passed to the handler do.
        Try
            Do While validator.Read()
            Loop
        Catch ex As Exception
            IsNotValid = True
        End Try

        validator.Close()

        Me._EDEXLogCollection.Add( _
                                      New EdexLog( _
                                                  EdexLog.EDEXLogEnum.StopValidation, _
                                                  EdexLog.EDEXTabelEnum.Onbekend, _
                                                  0, _
                                                  0, _
                                                  "[" & Format(DateTime.Now, Algemeen.LvsDbDatumTijdFormaat) & "]" _
                                                 ) _
                                    )

        ' IsNotValid is reset before reading and set by the handler or by an exception.
        Me._IsValid = Not Me.IsNotValid
        Return Me._IsValid

    End Function

    Private IsNotValid As Boolean
    ''' <summary>
    ''' Runs for every validation event, warnings included. Each one marks the file invalid and is
    ''' logged under its section, using the same backward section test as the well-formedness check.
    ''' </summary>
    Private Sub XmlValidatingReader_ValidationEventHandler(ByVal [sender] As Object, ByVal e As ValidationEventArgs)
        Dim tabel As EdexLog.EDEXTabelEnum
        IsNotValid = True

        Me._ExceptionMessage = Me.CleanExceptionMessage(e.Exception.Message)
        If regelLeerkrachten > 0 AndAlso e.Exception.LineNumber > regelLeerkrachten Then
            tabel = EdexLog.EDEXTabelEnum.Leerkracht
        ElseIf regelLeerlingen > 0 AndAlso e.Exception.LineNumber > regelLeerlingen Then
            tabel = EdexLog.EDEXTabelEnum.Leerling
        ElseIf regelGroepen > 0 AndAlso e.Exception.LineNumber > regelGroepen Then
            tabel = EdexLog.EDEXTabelEnum.Groep
        ElseIf regelSchool > 0 AndAlso e.Exception.LineNumber > regelSchool Then
            tabel = EdexLog.EDEXTabelEnum.School
        Else
            tabel = EdexLog.EDEXTabelEnum.Onbekend
        End If


        Me._EDEXLogCollection.Add( _
                                    New EdexLog( _
                                                EdexLog.EDEXLogEnum.XmlSchema, _
                                                tabel, _
                                                e.Exception.LineNumber, _
                                                e.Exception.LinePosition, _
                                                Me._ExceptionMessage _
                                               ) _
                                  )

    End Sub

    Private Function CleanExceptionMessage(ByVal message As String) As String
        Dim index As Integer = message.LastIndexOf(". An ")

        If index = -1 Then index = message.LastIndexOf(". Er ")
        If index = -1 Then index = message.LastIndexOf(" in file 'file:")
        If index = -1 Then index = message.LastIndexOf(" in het bestand file:")
        If index = -1 Then index = message.LastIndexOf(". Line ")
        If index = -1 Then index = message.LastIndexOf(". Regel ")

        If index > -1 Then
            message = message.Substring(0, index) & "."
        End If

        Return message
    End Function
End Class
