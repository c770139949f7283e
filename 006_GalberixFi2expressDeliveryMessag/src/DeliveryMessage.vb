Imports System.Xml.Serialization
Imports System.IO
Imports Ionic.Zip

''' <summary>
''' Loaded files must have this root element in this namespace, or the serializer rejects them.
''' </summary>
<Xml.Serialization.XmlRootAttribute("fi2deliverymessage", _
    Namespace:="http://www.fi2.se/schemas/1.3")> _
Public Class DeliveryMessage
    Inherits Messagebase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal schemaLocation As String)
        MyBase.New(schemaLocation)
    End Sub

    Private mMessageData As DeliveryMessageData = New DeliveryMessageData
    <XmlElement("fi2messagedata")> _
    Public Property Messagedata() As DeliveryMessageData
        Get
            Return mMessageData
        End Get
        Set(ByVal value As DeliveryMessageData)
            mMessageData = value
        End Set
    End Property

    ''' <summary>
    ''' The serializer maps the fi2deliverymessage root onto this class.
    ''' </summary>
    Public Shared Function Load(ByVal filename As String) As DeliveryMessage

        Return Messagebase.Load(filename, GetType(DeliveryMessage))

    End Function

    Public Sub ZipPackage(ByVal packagename As String, ByVal messageFileName As String, ByVal files As List(Of String))
        ZipPackage(packagename, messageFileName, files, Nothing, False)
    End Sub

    Public Sub ZipPackage(ByVal packagename As String, ByVal messageFileName As String, ByVal files As List(Of String), ByVal basePath As String)
        ZipPackage(packagename, messageFileName, files, basePath, False)
    End Sub

    ''' <summary>
    ''' Passing "" rather than Nothing as basePath keeps each file's relative folder under
    ''' Documents; Nothing puts every file flat in Documents, but for a second file of a name.
    ''' </summary>
    Public Sub ZipPackage(ByVal packagename As String, ByVal messageFileName As String, ByVal files As List(Of String), ByVal useCommonDenominator As Boolean)
        ZipPackage(packagename, messageFileName, files, If(useCommonDenominator, "", Nothing), useCommonDenominator)
    End Sub

    ''' <summary>
    ''' Saves the message to the temp folder and puts it at the zip root. It adds each existing
    ''' file under Documents, writes the zip to packagename and deletes the temp message file.
    ''' Paths that don't exist are skipped without error.
    ''' </summary>
    Private Sub ZipPackage(ByVal packagename As String, ByVal messageFileName As String, ByVal files As List(Of String), ByVal basePath As String, ByVal useCommonDenominator As Boolean)

        'begin a file block
        Using lZipFile As ZipFile = New ZipFile

            'create a temp path to use
            Dim lTemp As String = Path.GetTempPath()

            'add that path to the file name
            messageFileName = lTemp & messageFileName

            'save the messagepackage to that file
            Save(messageFileName)

            'add message file first
            lZipFile.AddFile(messageFileName, "")

            'create a placeholder for the lowest denominator of directories
            Dim lLowestCommonDirectory As String = ""
            ' Builds the longest run of characters shared by every path, then cuts it back to
            ' its last backslash. Example: C:\a\b\x.txt and C:\a\c\y.txt share C:\a\, so their
            ' entries become Documents\b\ and Documents\c\. If no backslash sits past the
            ' first character, the raw prefix is kept.
            If useCommonDenominator Then
                ' files.Count is read here, so files must not be Nothing when
                ' useCommonDenominator is set.
                If files.Count > 0 Then
                    Dim lFirstFile As String = files(0)
                    Dim lFileNamesMismatch As Boolean = False
                    For i As Integer = 0 To lFirstFile.Length - 1
                        For Each lFile As String In files
                            ' A shorter path ends the shared prefix at its own length.
                            If lFile.Length <= i Then
                                lFileNamesMismatch = True
                            ElseIf Not lFirstFile.Chars(i).Equals(lFile.Chars(i)) Then
                                lFileNamesMismatch = True
                            End If
                        Next
                        If lFileNamesMismatch Then
                            Exit For
                        Else
                            lLowestCommonDirectory = lLowestCommonDirectory & lFirstFile.Chars(i)
                        End If
                    Next
                End If
                Dim lIndex As Integer = lLowestCommonDirectory.LastIndexOf("\")
                If lIndex > 0 Then
                    lLowestCommonDirectory = lLowestCommonDirectory.Substring(0, lIndex) & "\"
                End If
            End If

            If Not basePath Is Nothing Then
                basePath = basePath.ToLower
            End If

            'add all the other files
            If Not files Is Nothing Then
                For Each lFile As String In files

                    'create a fileinfo object
                    Dim lFileinfo As FileInfo = New FileInfo(lFile)

                    'check that the file really does exist
                    If lFileinfo.Exists Then
                        ' With no basePath every file lands flat in Documents; a second file
                        ' of the same name keeps its folder path below Documents instead.
                        If basePath Is Nothing AndAlso Not lZipFile.ContainsEntry("Documents/" & lFileinfo.Name) Then
                            'use the defualt documents
                            lZipFile.AddFile(lFile, "Documents")
                        Else
                            'get the file's directory
                            Dim lDirectory As String = lFileinfo.Directory.FullName & "\"
                            ' The common prefix is removed first, then basePath is removed
                            ' from what remains; both tests ignore case.
                            If useCommonDenominator And lLowestCommonDirectory.Length > 0 Then
                                If lDirectory.StartsWith(lLowestCommonDirectory, StringComparison.OrdinalIgnoreCase) Then
                                    lDirectory = lDirectory.Substring(lLowestCommonDirectory.Length)
                                End If
                            End If
                            If basePath IsNot Nothing AndAlso lDirectory.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
                                lDirectory = lDirectory.Substring(basePath.Length)
                            End If

                            Dim lFileInfoParent As DirectoryInfo = lFileinfo.Directory
                            lDirectory = lDirectory.Replace(lFileInfoParent.Root.FullName, "")

                            'add path infront of it
                            lDirectory = "Documents\" & lDirectory

                            'add the file
                            lZipFile.AddFile(lFile, lDirectory)
                        End If
                    End If
                Next
            End If


            ' The temp message file is read when the zip is saved, so it can only be deleted
            ' after Save.
            AddHandler lZipFile.SaveProgress, AddressOf ZipFile_SaveProgress

            'save the zipfile
            lZipFile.Save(packagename)

            'delete the message file
            File.Delete(messageFileName)

        End Using


    End Sub


    ''' <summary>
    ''' This writes rather than reads a package: it saves the message to the temp folder, zips
    ''' only that file to packagename and deletes the temp file.
    ''' </summary>
    Public Sub UnzipPackage(ByVal packagename As String, ByVal filename As String)

        ' using al;lows me to save data withut taking care of disposing of memory, it is automatically done with the end of the call
        Using lZipFile As ZipFile = New ZipFile

            'create a temp path to use
            Dim lTemp As String = Path.GetTempPath()

            'add that path to the file name
            filename = lTemp & filename

            'save
            Save(filename)

            'add to the file
            lZipFile.AddFile(filename, "")

            AddHandler lZipFile.SaveProgress, AddressOf ZipFile_SaveProgress

            'save the zipfile
            lZipFile.Save(packagename)

            'delete file
            File.Delete(filename)

        End Using

    End Sub

    Private Sub ZipFile_SaveProgress(ByVal sender As Object, ByVal e As Ionic.Zip.SaveProgressEventArgs)
        Select Case e.EventType
                Case Ionic.Zip.ZipProgressEventType.Saving_AfterWriteEntry

                Case Ionic.Zip.ZipProgressEventType.Saving_Completed

                Case Ionic.Zip.ZipProgressEventType.Saving_AfterSaveTempArchive

                Case Ionic.Zip.ZipProgressEventType.Saving_BeforeRenameTempArchive

                Case Ionic.Zip.ZipProgressEventType.Saving_AfterRenameTempArchive

                Case Ionic.Zip.ZipProgressEventType.Saving_AfterCompileSelfExtractor

                Case Ionic.Zip.ZipProgressEventType.Saving_EntryBytesRead


        End Select
    End Sub

End Class
