' Holds the module-wide names, layer settings and lookup tables for the HMap side, and locates the
' symbol folder and the GIS point block file on disk. getValisGisPoint_BlockNameFile relies on
' getValisSymbolFolder for its search root, and both keep their result in private fields so that
' later calls can reuse it. Failures are reported through MessageAdd2 instead of being thrown. The
' two conversion functions rewrite strings character by character or by fixed replacements.
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Namespace HMap
Friend Module AppConstants

    Public Const TREE_SETTINGS_DisplayName As String = "Einstellungen"
    Public Const TREE_FILES_DisplayName As String = "Dateien"


    Public Const ValisAcadDefNames_PREFIX As String = "VALIS_" 'important!! For Reconnection after New Drawing Template is added
    Public Const ValisAcadDefNames_SUFFIX As String = ""


    ''' <summary>
    ''' Each character in this set is replaced by disallowedCharReplacement in convertToValidName,
    ''' so a name such as "a/b" becomes "a$b".
    ''' </summary>
    Private Const disallowedCharForNAMES As String = "\/|:;"",'=*?<>"
    Private Const disallowedCharReplacement As String = "$"

#Region "VALIS_SEGMENT_TYPE"
    Public Enum ValisSegmentType
        Punkt = 0
        Beschriftung = 1          'Beschriftung
        Symbol = 2                'Symbol / Kreis
        Netzmarke = 3             'Netzmarke
        Verbindung = 4            'Verbindung
        Bemassung = 5             'Bemassung
        Flaeche = 6               'Fläche
        Raster = 8
    End Enum
    ''' <summary>
    ''' These three arrays are parallel and are read by position. Raster has value 8 and there is no
    ''' 7, so Raster sits at index 7 here. A lookup must therefore find the position of the ID in
    ''' this array rather than use the enum value as an index.
    ''' </summary>
    Public ValisSegmentType_IDs() As Integer = {
                                                ValisSegmentType.Punkt,
                                                ValisSegmentType.Beschriftung,
                                                ValisSegmentType.Symbol,
                                                ValisSegmentType.Netzmarke,
                                                ValisSegmentType.Verbindung,
                                                ValisSegmentType.Bemassung,
                                                ValisSegmentType.Flaeche,
                                                ValisSegmentType.Raster
                                                }

    Public ValisSegmentType_ObjectTypeNames() As String = {
                                                "Punkt",
                                                "Beschriftung",
                                                "Symbol",
                                                "Netzmarke",
                                                "Verbindung",
                                                "Bemassung",
                                                "Fläche",
                                                "Raster"
                                                }

    ''' <summary>
    ''' Gives the table name at the same position as the ID and the object type name, so Netzmarke
    ''' at index 3 maps to "HEKTAR".
    ''' </summary>
    Public ValisSegmentType_TableNames() As String = {
                                                  "PUNKT",
                                                  "BESCH",
                                                  "SYMBOL",
                                                  "HEKTAR",      'Netzmarke
                                                  "GRAFIK",      'Verbindung
                                                  "BEMASS",      'Bemassung
                                                  "FLAECHE",     'Flaeche
                                                  "RASTER"
                                                }

#End Region

#Region "Valis VALIS_AcadDefName"

    Public Const ValisGisBaseGraphic_EEDAppName As String = "ValisGisBaseGraphic"
    Public Const ValisGisBaseData_EEDAppName As String = "ValisGisBaseData"
    Public Const ValisGisBase_LayerName As String = "GisBaseGeom"
    Public Const ValisGisBase_LayerColorIndex As Short = 8
    Public Const ValisGisBase_ZoomExtentsAfterImport As Boolean = True

    Public Const ValisDispRep_EEDAppName As String = "ValisDispRep"
    Public Const ValisDispRep_LayerName As String = "DispRep"
    Public Const ValisDispRep_LayerColorIndex As Short = 30
    Public Const ValisDispRep_TextLineSpaceFactor As Double = 1.8
    ''' <summary>
    ''' The VB "/" operator divides as floating point, so this constant is 0.75 and not 0.
    ''' </summary>
    Public Const ValisDispRep_TextWidthFactorDefault As Double = 3 / 4

    Public Const ValisView_EEDAppName As String = "ValisView"
    Public Const ValisView_LayerName As String = "ValisView"
    Public Const ValisView_LayerColorIndex As Short = 253

#End Region

#Region "Export parameter"

    Public Const ValisGisPointBlock_BlockName As String = "HMapGisPoint"

    Private pSymbFolder As String = ""
    Private pSymbFolderEvaluated As Boolean = False
    ''' <summary>
    ''' The folder is resolved against the application directory, two levels up. The cache flag is
    ''' set only when the folder exists. After a failure, every later call tries again and posts the
    ''' message again.
    ''' </summary>
    Public Function getValisSymbolFolder() As String

        If Not pSymbFolderEvaluated Then
            Dim mySymbFolder As String = My.Computer.FileSystem.CombinePath(My.Application.Info.DirectoryPath, "..\..\Symbols\HMap\Valis")

            If Not My.Computer.FileSystem.DirectoryExists(mySymbFolder) Then
                ' A failed create is ignored here because the DirectoryExists check below reports
                ' the missing folder.
                Try
                    My.Computer.FileSystem.CreateDirectory(mySymbFolder)
                Catch ex As Exception

                End Try
            End If

            If My.Computer.FileSystem.DirectoryExists(mySymbFolder) Then
                pSymbFolder = mySymbFolder
                pSymbFolderEvaluated = True
            Else
                MessageAdd2("No valid symbol folder '" & mySymbFolder & "'", Nothing, MsgTypes.All, False, Nothing)
                pSymbFolder = ""
            End If

        End If

        Return pSymbFolder
    End Function

    Private pGisPointBlock_FullFileName As String = ""
    Private pGisPointBlock_FullFileName_Evaluated As Boolean = False
    ''' <summary>
    ''' Liefert den Full file name des Blocks ValisGisPointBlock_BlockName, im Suchpfad getValisSymbolFolder
    ''' </summary>
    Public Function getValisGisPoint_BlockNameFile() As String
        ' The search runs on every call and is not skipped when the flag is already set. Once a
        ' file has been found, the flag stays True, so a later search that finds nothing still
        ' returns the earlier path.
        Dim myPath As String = getValisSymbolFolder()

        If Not String.IsNullOrWhiteSpace(myPath) Then
            If Not String.IsNullOrWhiteSpace(ValisGisPointBlock_BlockName) Then
                Dim myFileName As String = ValisGisPointBlock_BlockName.Trim

                ' The check ignores case, so "HMapGisPoint" is searched as "HMapGisPoint.dwg", and
                ' a name already ending in ".DWG" is left as it is.
                If Not myFileName.ToUpper.EndsWith(".DWG") Then
                    myFileName &= ".dwg"
                End If

                ' Subfolders are searched as well, and the first entry of the result is taken when
                ' several files match.
                Dim myFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(myPath,
                    FileIO.SearchOption.SearchAllSubDirectories, myFileName)

                If Not myFiles Is Nothing AndAlso myFiles.Count > 0 Then
                    pGisPointBlock_FullFileName = myFiles(0)
                    pGisPointBlock_FullFileName_Evaluated = True
                End If
            End If
        End If

        If Not pGisPointBlock_FullFileName_Evaluated Then
            pGisPointBlock_FullFileName = ""
            MessageAdd2("ValisGisPointBlock not found, name '" & ValisGisPointBlock_BlockName & "'", Nothing, MsgTypes.All, False, Nothing)
        End If

        Return pGisPointBlock_FullFileName
    End Function

#End Region

    'AutoCAD Legal Chars: The name can be up to 31 characters in length and can contain the letters A to Z (including extended Latin characters), numbers, and the special characters dollar sign ($), underscore (_), and hyphen (-).


    ''' <summary>
    ''' Ändert SourceName so, dass der NewName in AutoCad erlaubt ist.
    ''' </summary>
    ''' <param name="SourceName">Name, der umgewandelt wird.</param>
    ''' <returns>Der umgewandelte Name.</returns>
    Public Function convertToValidName(ByVal SourceName As String) As String
        ' The name is rebuilt one character at a time, for example "Ä/b ß" becomes "AE$b SS". Only
        ' the upper-case umlauts and ß are expanded, so lower-case ä, ö and ü pass through
        ' unchanged. An empty input returns "", and a Nothing input fails when Length is read.
        Dim myRet As String = ""
        Dim myRest As String = SourceName

        Do While myRest.Length > 0
            Dim myFirst As String = Left(myRest, 1)

            If myFirst = "Ä" Then
                myRet &= "AE"
            ElseIf myFirst = "Ö" Then
                myRet &= "OE"
            ElseIf myFirst = "Ü" Then
                myRet &= "UE"
            ElseIf myFirst = "ß" Then
                myRet &= "SS"
            Else
                ' Trim turns a single space into "", IndexOfAny then returns -1, and so spaces are
                ' copied unchanged.
                Dim myIdx As Integer = myFirst.Trim.IndexOfAny(disallowedCharForNAMES.ToCharArray)
                If myIdx >= 0 Then
                    myRet &= disallowedCharReplacement
                Else
                    myRet &= myFirst
                End If
            End If

            ' Mid with start 2 drops the first character and returns "" once only one character
            ' was left, which ends the loop.
            myRest = Mid(myRest, 2)
        Loop

        Return myRet
    End Function

    ''' <summary>
    ''' Resolves problems with german Umlauts when reading strings from Oracle database.
    ''' </summary>
    ''' <param name="SourceStr">oracle str with wrong chars.</param>
    ''' <returns>chars replaced str</returns>
    Public Function convertOracleStr(ByVal SourceStr As String) As String
        ' Two fixed two-character sequences are replaced wherever they occur, for example "K""?LN"
        ' becomes "KÖLN" and "G?RTEN" becomes "ÄRTEN". The quote sequence is replaced first. Any
        ' other "?" stays as it is.
        Dim myRet As String = SourceStr

        'http://www.ascii.cl/

        If myRet.Contains("""?") Then
            myRet = myRet.Replace("""?", "Ö")
        End If

        If myRet.Contains("G?") Then
            myRet = myRet.Replace("G?", "Ä")
        End If
        Return myRet
    End Function

    Public Const MessagesShowGrouped As Boolean = True


End Module
End Namespace
