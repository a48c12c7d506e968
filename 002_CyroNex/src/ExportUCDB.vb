Option Explicit On

Imports System.IO

Module ExportUCDB
    ' Write the fields names title row into the external output file 
    Private Function GetDataFieldsString(ByVal SheetName As String, ByVal Separator As Char) As String
        ' The first two fields are always named Section and Title whatever the sheet says, so
        ' reading the titles starts two columns after TPStartColumn.
        GetDataFieldsString = "Section" & Separator & "Title"
        Dim ColIndex As Integer

        For ColIndex = TPStartColumn + 2 To TPLastColumn
            Dim ColName As String
            If (IsCellFontBold(SheetName, TPStartRow, ColIndex)) Then
                ' Line breaks inside a title are turned into spaces so the field list stays on a
                ' single command line.
                ColName = GetCellValue(SheetName, TPStartRow, ColIndex).Replace(Chr(10), " "c)
            Else
                ' The "-" placeholder keeps later field names in their column positions.
                ColName = "-"
            End If
            GetDataFieldsString &= (Separator & ColName)
        Next
        ' With TPStartColumn 2 and titles Goal and Weight in columns 4 and 5, the result is
        ' "Section,Title,Goal,Weight" with the quotes included, so names with spaces stay one
        ' argument.
        GetDataFieldsString = """" & GetDataFieldsString & """"
    End Function

    Public Sub ExportToUCDB(ByVal UCDBFilePath As String, ByVal xml2ucdbDir As String, _
                            ByVal IniPath As String, ByVal XMLFilePath As String, _
                            ByVal logDirectory As String, ByVal xml2ucdbVer As String, _
                            ByVal TestplanTitle As String)
        Dim xml2ucdbexe As String
        Dim DataFieldsStr As String
        Dim logFile As String 'The path for writing the log file
        Dim Options As String 'xml2ucdb options

        'In case the xml2ucdb.exe is not found, This situtation indicate an error
        xml2ucdbexe = xml2ucdbDir & "\xml2ucdb.exe"

        DataFieldsStr = GetDataFieldsString(GetActiveSheetName(), ","c)

        'Check if the directory doesn't exit first
        If String.IsNullOrEmpty(xml2ucdbDir) OrElse _
            Not (Directory.Exists(xml2ucdbDir)) OrElse _
            Not (File.Exists(xml2ucdbexe)) Then

            MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_locate_xml2ucdb_exe_file), _
                   MsgBoxStyle.Information, GetErrorTitle(ErrorMsgTitleEnum.Export_Testplan_Failure))
            Exit Sub
        End If

        'Set up the xml2ucdb options
        Options = """" & xml2ucdbexe & """" & " -noautonumber -datafields " & _
                  DataFieldsStr & " -tagseparators , -root 0 -sectiontags Row" & _
                  " -datatags Cell -verbose"

        'Set additional xml2ucdb options if needed
        'In version 1.4 anything less create covitem then creates empty covitem causing a crash
        If xml2ucdbVer.Contains("10.1") OrElse _
            xml2ucdbVer.Contains("10.2") OrElse xml2ucdbVer.Contains("10.3") OrElse _
            xml2ucdbVer.Contains("10.4") Then

            'If the option is set to Autocounting for goals, then use covitem
            If ((Settings And SettingsMask.CreateCovItem) <> 0) Then
                ' The CreateCovItem bit of Settings turns on autocounting for goals.
                Options &= " -createcovitem"
            End If

            ' Patch to suppress warnings
            If (xml2ucdbVer.Contains("10.1b") _
                OrElse xml2ucdbVer.Contains("10.1c") _
                OrElse xml2ucdbVer.Contains("10.1d") _
                OrElse xml2ucdbVer.Contains("10.1e") _
                OrElse xml2ucdbVer.Contains("10.2") _
                OrElse xml2ucdbVer.Contains("10.3") _
                OrElse xml2ucdbVer.Contains("10.4")) Then

                Options &= " -suppressnoformatwarn"
            End If

            ' Patch xml2ucdb option -rowcomments for version 10.1e and later
            ' (up to 10.2d - yet to be fixed in the xml2ucdb released package)
            ' Newer versions should have this issue resolved
            If (xml2ucdbVer.Contains("10.4") OrElse _
                xml2ucdbVer.Contains("10.3") OrElse xml2ucdbVer.Contains("10.2") OrElse _
                xml2ucdbVer.Contains("10.1e")) Then

                ' The value Section is passed quoted on the command line.
                Options = Options & " -rowcomments ""Section"""
            End If
        End If

        'Set the name of the xml2ucdb.ini file
        If String.IsNullOrEmpty(IniPath) Then
            ' With no ini file chosen, the xml2ucdb.ini next to the executable is used.
            Options = (Options & " -cfgfilename """ & xml2ucdbDir & "\xml2ucdb.ini""")
        Else 'Use the user selected Ini file
            Options = (Options & " -cfgfilename """ & IniPath & """")
        End If

        'Set searchpath for xml2ucdb if there are child files
        If Not (String.IsNullOrEmpty(ChildXMLFilesPath)) Then
            Options = Options & " -searchpath " & ChildXMLFilesPath
        End If

        'Set the testplan title if testplan title is defined and the option of adding the testplan title to the main ucdb is enabled
        If Not (String.IsNullOrEmpty(TestplanTitle)) AndAlso _
            (Settings And SettingsMask.TpTitleSpreadsheet) <> 0 Then

            ' A custom title needs both a non-empty TestplanTitle and the TpTitleSpreadsheet bit;
            ' otherwise the title is the word Testplan.
            Options = Options & " -title """ & TestplanTitle & """"
        Else
            Options = Options & " -title Testplan"
        End If

        If Not (String.IsNullOrEmpty(xml2ucdbAddOptions)) Then
            ' Extra user options go before -ucdbfilename so that the output file and then the
            ' input XML stay the last arguments.
            Options = Options & " " & xml2ucdbAddOptions & " "
        End If

        Options = Options & " -ucdbfilename """ & UCDBFilePath & _
                  """ """ & XMLFilePath & """"

        logFile = logDirectory & "\TestplanToUCDBlog.txt"

        'Remove the old log file if any
        If IO.File.Exists(logFile) Then
            ' Deleting the old log first means the log opened at the end always comes from this
            ' run.
            IO.File.Delete(logFile)
        End If

        'In version 10.2b, there is an xml2ucdb bug that causes any external xml
        'to be converted as a testplan which messes up our import or export
        'So for version 10.2b, a work around is to temporarily copy the files 
        'and remove them once done
        If xml2ucdbVer.Contains("10.4") OrElse xml2ucdbVer.Contains("10.3") OrElse _
            xml2ucdbVer.Contains("10.2e") OrElse xml2ucdbVer.Contains("10.2d") OrElse _
            xml2ucdbVer.Contains("10.2c") OrElse xml2ucdbVer.Contains("10.2b") Then

            ' For these versions the tool runs straight from its own directory and no files are
            ' copied.
            RunShellCommand(Options, xml2ucdbDir, logFile)

        Else
            ' Any failure while copying is swallowed, and the conversion still runs.
            Try
                If Not (String.IsNullOrEmpty(ChildXMLFilesPath)) Then
                    Dim ChildXMLFilesPathList() As String
                    ChildXMLFilesPathList = GetValuesSepFromString(ChildXMLFilesPath, ","c)
                    'Trim given path
                    For Each ChildXMLpath As String In ChildXMLFilesPathList
                        ' Entries in ChildXMLFilesPath may be wrapped in double quotes, which are
                        ' stripped before the directory is listed.
                        Dim cleanString As String = ChildXMLpath.Trim(New Char() {""""c})
                        For Each xmlFile In Directory.GetFiles(cleanString, "*.xml")
                            ' Child XML files and the tool's .xsl files are copied into TmpPath,
                            ' overwriting any file with the same name, because the tool runs with
                            ' TmpPath as its directory.
                            File.Copy(xmlFile, TmpPath & "\" & Path.GetFileName(xmlFile), True)
                        Next
                    Next
                    For Each xslFile In Directory.GetFiles(xml2ucdbDir, "*.xsl")
                        File.Copy(xslFile, TmpPath & "\" & Path.GetFileName(xslFile), True)
                    Next
                End If
            Catch e As Exception
            End Try

            RunShellCommand(Options, TmpPath, logFile)

            'Delete the temporary created files
            Try
                ' This removes every .xsl and .xml file in TmpPath, not only the ones copied
                ' above.
                For Each xslFile In Directory.GetFiles(TmpPath, "*.xsl")
                    File.Delete(xslFile)
                Next

                For Each xmlFile In Directory.GetFiles(TmpPath, "*.xml")
                    File.Delete(xmlFile)
                Next
            Catch e As Exception
            End Try
        End If

        'Open the log file if it exits
        If IO.File.Exists(logFile) Then
            Process.Start("notepad", logFile)
        End If

    End Sub

End Module
