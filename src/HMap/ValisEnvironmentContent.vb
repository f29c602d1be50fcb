Namespace HMap

''' <summary>
''' The Valis environment: the definition files in the Valis folder (AppConstants.getValisSymbolFolder)
''' and the display entities made from them. Every file is plain text, one definition per line, fields
''' separated by ";"; empty lines and lines starting with "*" are ignored, decimals use ".". Sizes are
''' paper millimetres: at the draw scale 1:N a size s is s * N / 1000 drawing units in model space
''' (PLAN 3) and stays s in the layout (PLAN 2).
''' </summary>
Public Class ValisEnvironmentContent

#Region "Declarations"

    Private Shared pIsLoaded As Boolean = False
    Private Shared pFolder As String = ""
    ''' <summary>One entry per file read: "name (n definitions)", shown by the config dialog.</summary>
    Private Shared pFileSummary As New List(Of String)

    Private Shared pLayers As New Dictionary(Of Integer, EnvSettingsFileItem_LAYERTAB)
    Private Shared pPunktSymbole As New Dictionary(Of String, EnvSettingsFileItem_PUNKTSYMBOLTAB.Item)(StringComparer.OrdinalIgnoreCase)
    Private Shared pSymbole As New Dictionary(Of String, EnvSettingsFileItem_SYMBOLTAB.Item)(StringComparer.OrdinalIgnoreCase)
    Private Shared pTexte As New Dictionary(Of String, EnvSettingsFileItem_TEXTTAB.Item)(StringComparer.OrdinalIgnoreCase)
    Private Shared pLinien As New Dictionary(Of String, EnvSettingsFileItem_LINIENTAB.Item)(StringComparer.OrdinalIgnoreCase)

#End Region

#Region "Methods"

    ''' <summary>
    ''' Reads the environment files once, again when forceReset. showMessages shows the errors this
    ''' call added; showDialog then opens the (read-only) config dialog.
    ''' </summary>
    Public Shared Sub initEnvironment(ByVal forceReset As Boolean, ByVal showDialog As Boolean, ByVal showMessages As Boolean)
        Dim iMsgFirstID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)

        If forceReset OrElse Not pIsLoaded Then
            pLayers.Clear()
            pPunktSymbole.Clear()
            pSymbole.Clear()
            pTexte.Clear()
            pLinien.Clear()
            pFileSummary.Clear()
            pFolder = AppConstants.getValisSymbolFolder()

            addFileSummary(EnvSettingsFileItem_LAYERTAB.FileName, readDefinitionFile(Of EnvSettingsFileItem_LAYERTAB)(EnvSettingsFileItem_LAYERTAB.FileName, AddressOf EnvSettingsFileItem_LAYERTAB.fromFields, Sub(i) pLayers(i.pNumber) = i))
            addFileSummary(EnvSettingsFileItem_PUNKTSYMBOLTAB.FileName, readDefinitionFile(Of EnvSettingsFileItem_PUNKTSYMBOLTAB.Item)(EnvSettingsFileItem_PUNKTSYMBOLTAB.FileName, AddressOf EnvSettingsFileItem_PUNKTSYMBOLTAB.Item.fromFields, Sub(i) pPunktSymbole(i.pCode) = i))
            addFileSummary(EnvSettingsFileItem_SYMBOLTAB.FileName, readDefinitionFile(Of EnvSettingsFileItem_SYMBOLTAB.Item)(EnvSettingsFileItem_SYMBOLTAB.FileName, AddressOf EnvSettingsFileItem_SYMBOLTAB.Item.fromFields, Sub(i) pSymbole(i.pCode) = i))
            addFileSummary(EnvSettingsFileItem_TEXTTAB.FileName, readDefinitionFile(Of EnvSettingsFileItem_TEXTTAB.Item)(EnvSettingsFileItem_TEXTTAB.FileName, AddressOf EnvSettingsFileItem_TEXTTAB.Item.fromFields, Sub(i) pTexte(i.pCode) = i))
            addFileSummary(EnvSettingsFileItem_LINIENTAB.FileName, readDefinitionFile(Of EnvSettingsFileItem_LINIENTAB.Item)(EnvSettingsFileItem_LINIENTAB.FileName, AddressOf EnvSettingsFileItem_LINIENTAB.Item.fromFields, Sub(i) pLinien(i.pCode) = i))

            pIsLoaded = True
        End If

        If showMessages AndAlso iMsgFirstID < TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Err) Then
            TORTERIOTools.TORTERIOMessaging.MessagesShow(iMsgFirstID, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, Nothing, True, False)
        End If

        If showDialog Then
            Using frm As New F_ValisEnvironment
                frm.showContent(pFolder, pFileSummary)
                frm.ShowDialog()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A Valis rotation (gon, clockwise from north) as a CAD rotation (radians, counter-clockwise
    ''' from east), in [0, 2 Pi): 0 gon gives Pi / 2, 100 gon gives 0.
    ''' </summary>
    Public Shared Function ValisRot_to_CadRotRad(ByVal ValisRot As Double) As Double
        Dim Ret As Double = (100.0# - ValisRot) * Math.PI / 200.0#
        Ret = Ret Mod (2 * Math.PI)
        If Ret < 0 Then Ret += 2 * Math.PI
        Return Ret
    End Function

    Public Shared Function getPUNKTSYMBOL(ByVal Code As String, ByVal ScaleCodeStr As String) As EnvSettingsFileItem_PUNKTSYMBOLTAB.Item
        Return getDefinition(pPunktSymbole, Code, ScaleCodeStr)
    End Function

    Public Shared Function getSYMBOL(ByVal Code As String, ByVal ScaleCodeStr As String) As EnvSettingsFileItem_SYMBOLTAB.Item
        Return getDefinition(pSymbole, Code, ScaleCodeStr)
    End Function

    Public Shared Function getTEXTDEF(ByVal Code As String, ByVal ScaleCodeStr As String) As EnvSettingsFileItem_TEXTTAB.Item
        Return getDefinition(pTexte, Code, ScaleCodeStr)
    End Function

    Public Shared Function getLINIENDEF(ByVal Code As String, ByVal ScaleCodeStr As String) As EnvSettingsFileItem_LINIENTAB.Item
        Return getDefinition(pLinien, Code, ScaleCodeStr)
    End Function

    ''' <summary>
    ''' A copy of the definition of Code that holds the draw scale N of ScaleCodeStr ("1000" = 1:1000).
    ''' Nothing when the code has no definition, or (with a message) when the scale is no positive number.
    ''' </summary>
    Private Shared Function getDefinition(Of T As EnvSettingsItem)(ByVal Defs As Dictionary(Of String, T), ByVal Code As String, ByVal ScaleCodeStr As String) As T
        If Not pIsLoaded Then initEnvironment(False, False, False)

        If Code Is Nothing OrElse Not Defs.ContainsKey(Code.Trim) Then Return Nothing

        Dim MaßstabsZahl As Double = 0
        If ScaleCodeStr IsNot Nothing Then MaßstabsZahl = Val(ScaleCodeStr.Replace(",", "."))
        If MaßstabsZahl <= 0 Then
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Invalid draw scale '" & ScaleCodeStr & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            Return Nothing
        End If

        Return DirectCast(Defs(Code.Trim).atScale(MaßstabsZahl), T)
    End Function

    Private Shared Sub addFileSummary(ByVal FileName As String, ByVal Count As Integer)
        If Count >= 0 Then pFileSummary.Add(FileName & " (" & Count.ToString & " definitions)")
    End Sub

    ''' <summary>
    ''' Reads FileName in the Valis folder: parseFields turns the trimmed fields of a line into an
    ''' item (Nothing or an exception = bad line, reported), addItem takes it. Returns the number of
    ''' items, -1 (reported) when the file is missing or unreadable.
    ''' </summary>
    Private Shared Function readDefinitionFile(Of T As Class)(ByVal FileName As String, ByVal parseFields As Func(Of String(), T), ByVal addItem As Action(Of T)) As Integer
        Dim Ret As Integer = 0
        Dim FullFileName As String = IO.Path.Combine(AppConstants.getValisSymbolFolder(), FileName)

        If Not IO.File.Exists(FullFileName) Then
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Valis environment file not found: '" & FullFileName & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            Return -1
        End If

        Dim FileLines() As String
        Try
            FileLines = IO.File.ReadAllLines(FullFileName)
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd2("Valis environment file could not be read: '" & FullFileName & "'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            Return -1
        End Try

        For LineNr As Integer = 1 To FileLines.Length
            Dim LineStr As String = FileLines(LineNr - 1)
            If String.IsNullOrWhiteSpace(LineStr) OrElse LineStr.TrimStart.StartsWith("*") Then Continue For

            Dim myItem As T = Nothing
            Try
                myItem = parseFields(LineStr.Split(";"c).Select(Function(s) s.Trim).ToArray)
            Catch ex As Exception
                myItem = Nothing
            End Try

            If myItem Is Nothing Then
                TORTERIOTools.TORTERIOMessaging.MessageAdd2("Invalid line " & LineNr.ToString & " in Valis environment file '" & FullFileName & "': '" & LineStr & "'", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
            Else
                addItem(myItem)
                Ret += 1
            End If
        Next

        Return Ret
    End Function

    ''' <summary>A number of a definition file (invariant culture); throws on anything else.</summary>
    Private Shared Function toDouble(ByVal Field As String) As Double
        Return Double.Parse(Field, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>An ACI colour 1..255 of a definition file; throws on anything else.</summary>
    Private Shared Function toColorIndex(ByVal Field As String) As Short
        Dim Ret As Short = Short.Parse(Field, System.Globalization.CultureInfo.InvariantCulture)
        If Ret < 1 OrElse Ret > 255 Then Throw New FormatException("Colour index out of range")
        Return Ret
    End Function

    ''' <summary>The row's PLAN, -1 without one.</summary>
    Private Shared Function getPLAN(ByVal RowGraphic As DataRow) As Integer
        If RowGraphic IsNot Nothing AndAlso RowGraphic.Table.Columns.Contains("PLAN") Then Return CInt(RowGraphic.Item("PLAN"))
        Return -1
    End Function

    ''' <summary>Drawing units per paper millimetre: 1 in the layout (PLAN 2), N / 1000 in model space.</summary>
    Private Shared Function getSizeFactor(ByVal ValisPLAN As Integer, ByVal MaßstabsZahl As Double) As Double
        If ValisPLAN = 2 Then Return 1.0#
        Return MaßstabsZahl / 1000.0#
    End Function

#End Region

#Region "Definition items"

    ''' <summary>
    ''' A definition of one code; getPUNKTSYMBOL etc. hand out copies that hold the draw scale.
    ''' </summary>
    Public MustInherit Class EnvSettingsItem
        Friend pCode As String = ""
        Friend pMaßstabsZahl As Double = 1000

        Friend Function atScale(ByVal MaßstabsZahl As Double) As EnvSettingsItem
            Dim Ret As EnvSettingsItem = DirectCast(Me.MemberwiseClone(), EnvSettingsItem)
            Ret.pMaßstabsZahl = MaßstabsZahl
            Return Ret
        End Function
    End Class

    ''' <summary>
    ''' Layer table, LAYERTAB.txt: number;name;colour. The display layer of a number is
    ''' ValisAcadDefNames_PREFIX + name, with the number in its description.
    ''' </summary>
    Public Class EnvSettingsFileItem_LAYERTAB
        Friend Const FileName As String = "LAYERTAB.txt"

        Friend pNumber As Integer
        Friend pName As String = ""
        Friend pColorIndex As Short

        Friend Shared Function fromFields(ByVal Fields() As String) As EnvSettingsFileItem_LAYERTAB
            If Fields.Length <> 3 OrElse Fields(1) = "" Then Return Nothing
            Dim Ret As New EnvSettingsFileItem_LAYERTAB
            Ret.pNumber = Integer.Parse(Fields(0), System.Globalization.CultureInfo.InvariantCulture)
            Ret.pName = Fields(1)
            Ret.pColorIndex = toColorIndex(Fields(2))
            If Ret.pNumber <= 0 Then Return Nothing
            Return Ret
        End Function

        ''' <summary>
        ''' The display layer for the row's LAYER number; ObjectId.Null when the number has no entry.
        ''' </summary>
        Public Shared Function createDispRepLayer(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef RowGraphic As DataRow) As Autodesk.AutoCAD.DatabaseServices.ObjectId
            If Not pIsLoaded Then initEnvironment(False, False, False)

            Dim LayNr As Integer
            If RowGraphic IsNot Nothing AndAlso RowGraphic.Table.Columns.Contains("LAYER") AndAlso Integer.TryParse(RowGraphic.Item("LAYER").ToString, LayNr) AndAlso pLayers.ContainsKey(LayNr) Then
                Dim LayDef As EnvSettingsFileItem_LAYERTAB = pLayers.Item(LayNr)
                Return DwgConnect.createLayer(AcadDocDB, TrAct, AppConstants.ValisAcadDefNames_PREFIX & LayDef.pName, LayDef.pColorIndex, True, LayDef.pNumber)
            End If

            Return Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
        End Function
    End Class

    ''' <summary>Point-symbol table, PUNKTSYMBOLTAB.txt: code;block file name (in the Valis folder);size mm.</summary>
    Public Class EnvSettingsFileItem_PUNKTSYMBOLTAB
        Friend Const FileName As String = "PUNKTSYMBOLTAB.txt"

        Public Class Item
            Inherits EnvSettingsItem

            Friend pBlockFileName As String = ""
            Friend pSize As Double

            Friend Shared Function fromFields(ByVal Fields() As String) As Item
                If Fields.Length <> 3 OrElse Fields(0) = "" OrElse Fields(1) = "" Then Return Nothing
                Dim Ret As New Item
                Ret.pCode = Fields(0)
                Ret.pBlockFileName = Fields(1)
                Ret.pSize = toDouble(Fields(2))
                If Ret.pSize <= 0 Then Return Nothing
                Return Ret
            End Function

            ''' <summary>
            ''' A reference of the definition's block at the point's base entity, in the same space,
            ''' rotated by RotCAD and scaled to the size. The item already holds the draw scale of
            ''' ScaleCodeStr (getPUNKTSYMBOL was asked with it).
            ''' </summary>
            Public Function createCadEnt(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal GisPnt As DwgConnect.vGisPoint, ByVal ScaleCodeStr As String) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Dim Ret As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Try
                    Dim BaseEnt As Autodesk.AutoCAD.DatabaseServices.BlockReference = GisPnt.getGisBaseEnt(TrAct, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If BaseEnt IsNot Nothing Then
                        Dim DestBlock As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TrAct.GetObject(BaseEnt.BlockId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim Scl As Double = pSize * getSizeFactor(getPLAN(GisPnt.pRowGraphic), pMaßstabsZahl)
                        Dim BlockFile As String = IO.Path.Combine(AppConstants.getValisSymbolFolder(), pBlockFileName)
                        Dim InsID As Autodesk.AutoCAD.DatabaseServices.ObjectId = TORTERIOAcadConn.TORTERIOAcTools.BlockRefInsert(TrAct, DestBlock, BlockFile, BaseEnt.Position, Autodesk.AutoCAD.DatabaseServices.ObjectId.Null, New Autodesk.AutoCAD.Geometry.Scale3d(Scl), GisPnt.RotCAD, True, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err)
                        If InsID.IsValid Then Ret.Add(InsID)
                    End If
                Catch ex As Exception
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating point symbol '" & pCode & "'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End Try
                Return Ret
            End Function
        End Class
    End Class

    ''' <summary>Symbol table, SYMBOLTAB.txt: code;Kreis;diameter mm;colour.</summary>
    Public Class EnvSettingsFileItem_SYMBOLTAB
        Friend Const FileName As String = "SYMBOLTAB.txt"

        Public Class Item
            Inherits EnvSettingsItem

            Friend pDiameter As Double
            Friend pColorIndex As Short

            Friend Shared Function fromFields(ByVal Fields() As String) As Item
                If Fields.Length <> 4 OrElse Fields(0) = "" OrElse Not Fields(1).Equals("Kreis", StringComparison.OrdinalIgnoreCase) Then Return Nothing
                Dim Ret As New Item
                Ret.pCode = Fields(0)
                Ret.pDiameter = toDouble(Fields(2))
                Ret.pColorIndex = toColorIndex(Fields(3))
                If Ret.pDiameter <= 0 Then Return Nothing
                Return Ret
            End Function

            ''' <summary>
            ''' A circle of the definition's diameter around the point's base entity, in the same space.
            ''' The item already holds the draw scale of ScaleCodeStr.
            ''' </summary>
            Public Function createCadEnt(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal GisPnt As DwgConnect.vGisPoint, ByVal ScaleCodeStr As String) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Dim Ret As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Try
                    Dim BaseEnt As Autodesk.AutoCAD.DatabaseServices.BlockReference = GisPnt.getGisBaseEnt(TrAct, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If BaseEnt IsNot Nothing Then
                        Dim DestBlock As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TrAct.GetObject(BaseEnt.BlockId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim Radius As Double = pDiameter / 2 * getSizeFactor(getPLAN(GisPnt.pRowGraphic), pMaßstabsZahl)
                        Dim myCircle As New Autodesk.AutoCAD.DatabaseServices.Circle(BaseEnt.Position, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, Radius)
                        myCircle.ColorIndex = pColorIndex
                        Ret.Add(DestBlock.AppendEntity(myCircle))
                        TrAct.AddNewlyCreatedDBObject(myCircle, True)
                    End If
                Catch ex As Exception
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating symbol '" & pCode & "'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End Try
                Return Ret
            End Function
        End Class
    End Class

    ''' <summary>Text table, TEXTTAB.txt: code;height mm;width factor (empty = ValisDispRep_TextWidthFactorDefault).</summary>
    Public Class EnvSettingsFileItem_TEXTTAB
        Friend Const FileName As String = "TEXTTAB.txt"

        Public Class Item
            Inherits EnvSettingsItem

            Friend pHeight As Double
            Friend pWidthFactor As Double = AppConstants.ValisDispRep_TextWidthFactorDefault

            Friend Shared Function fromFields(ByVal Fields() As String) As Item
                If Fields.Length < 2 OrElse Fields.Length > 3 OrElse Fields(0) = "" Then Return Nothing
                Dim Ret As New Item
                Ret.pCode = Fields(0)
                Ret.pHeight = toDouble(Fields(1))
                If Fields.Length = 3 AndAlso Fields(2) <> "" Then Ret.pWidthFactor = toDouble(Fields(2))
                If Ret.pHeight <= 0 OrElse Ret.pWidthFactor <= 0 Then Return Nothing
                Return Ret
            End Function

            ''' <summary>
            ''' One text per line of TextObj at the label's point, lines ValisDispRep_TextLineSpaceFactor
            ''' times the height apart, rotated by RotCAD, placed through Layout.addEntity with the
            ''' graphic row's PLAN.
            ''' </summary>
            Public Function createCadEnt(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal GisPnt As DwgConnect.vGisPoint, ByVal Layout As DwgConnect.ValisLayout, ByVal TextObj As String) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Dim Ret As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Try
                    Dim ValisPLAN As Integer = getPLAN(GisPnt.pRowGraphic)
                    Dim TxtHeight As Double = pHeight * getSizeFactor(ValisPLAN, pMaßstabsZahl)
                    Dim LineDist As Double = AppConstants.ValisDispRep_TextLineSpaceFactor * TxtHeight
                    Dim ModSP As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TORTERIOAcadConn.TORTERIOAcTools.getModelSpace(TrAct, AcadDocDB, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                    Dim TxtLines() As String = If(TextObj, "").Replace(vbCr, "").Split(ControlChars.Lf)
                    For LineNdx As Integer = 0 To TxtLines.Length - 1
                        If Not String.IsNullOrWhiteSpace(TxtLines(LineNdx)) Then
                            Dim myText As New Autodesk.AutoCAD.DatabaseServices.DBText()
                            myText.TextString = TxtLines(LineNdx)
                            myText.Height = TxtHeight
                            myText.WidthFactor = pWidthFactor
                            myText.Rotation = GisPnt.RotCAD
                            ' Each line moves down along the text's own vertical axis.
                            myText.Position = New Autodesk.AutoCAD.Geometry.Point3d(GisPnt.Pnt.X + LineNdx * LineDist * Math.Sin(GisPnt.RotCAD), GisPnt.Pnt.Y - LineNdx * LineDist * Math.Cos(GisPnt.RotCAD), GisPnt.Pnt.Z)
                            Dim TextEnt As Autodesk.AutoCAD.DatabaseServices.Entity = myText
                            Dim TextID As Autodesk.AutoCAD.DatabaseServices.ObjectId = Layout.addEntity(TrAct, TextEnt, ModSP, ValisPLAN)
                            If TextID.IsValid Then
                                Ret.Add(TextID)
                            Else
                                myText.Dispose()
                            End If
                        End If
                    Next
                Catch ex As Exception
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating text '" & pCode & "'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End Try
                Return Ret
            End Function
        End Class
    End Class

    ''' <summary>Line table, LINIENTAB.txt: code;colour;width mm.</summary>
    Public Class EnvSettingsFileItem_LINIENTAB
        Friend Const FileName As String = "LINIENTAB.txt"

        Public Class Item
            Inherits EnvSettingsItem

            Friend pColorIndex As Short
            Friend pWidth As Double

            Friend Shared Function fromFields(ByVal Fields() As String) As Item
                If Fields.Length <> 3 OrElse Fields(0) = "" Then Return Nothing
                Dim Ret As New Item
                Ret.pCode = Fields(0)
                Ret.pColorIndex = toColorIndex(Fields(1))
                Ret.pWidth = toDouble(Fields(2))
                If Ret.pWidth < 0 Then Return Nothing
                Return Ret
            End Function

            ''' <summary>
            ''' A copy of the line's base entity in the same space, with the definition's colour and
            ''' (for a Polyline) width.
            ''' </summary>
            Public Function createCadEnt(ByRef AcadDocDB As Autodesk.AutoCAD.DatabaseServices.Database, ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal GisLine As DwgConnect.vGisLine) As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Dim Ret As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Try
                    If GisLine.pGeomObjID.IsValid Then
                        Dim BaseEnt As Autodesk.AutoCAD.DatabaseServices.Entity = TrAct.GetObject(GisLine.pGeomObjID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        Dim DestBlock As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TrAct.GetObject(BaseEnt.BlockId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim LineEnt As Autodesk.AutoCAD.DatabaseServices.Entity = DirectCast(BaseEnt.Clone(), Autodesk.AutoCAD.DatabaseServices.Entity)
                        LineEnt.ColorIndex = pColorIndex
                        If TypeOf LineEnt Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                            DirectCast(LineEnt, Autodesk.AutoCAD.DatabaseServices.Polyline).ConstantWidth = pWidth * getSizeFactor(getPLAN(GisLine.pRowGraphic), pMaßstabsZahl)
                        End If
                        Ret.Add(DestBlock.AppendEntity(LineEnt))
                        TrAct.AddNewlyCreatedDBObject(LineEnt, True)
                    End If
                Catch ex As Exception
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating line '" & pCode & "'", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                End Try
                Return Ret
            End Function
        End Class
    End Class

#End Region

#Region "PLA"

    ''' <summary>
    ''' The project's plot layout, &lt;projectName&gt;.PLA in the Valis folder, one view per line:
    ''' name;origin X;origin Y;scale number;paper width mm;paper height mm;layer mask;layer mask;...
    ''' Item 0 is the title block ("Kopf"), item 1 the data view ("Daten"). The file is read on
    ''' every New; a missing file or a bad line is reported and gives fewer view items.
    ''' </summary>
    Public Class EnvSettings_PLA

        Friend pViewItems As New List(Of ViewItem)

        Public Sub New(ByVal ProjectName As String)
            readDefinitionFile(Of ViewItem)(ProjectName & ".PLA", AddressOf ViewItem.fromFields, Sub(v) pViewItems.Add(v))
        End Sub

        Public Class ViewItem
            Friend pAusschnittName As String = ""
            ''' <summary>The view's origin in plan coordinates (metres; paper mm for the title block).</summary>
            Friend pX As Double
            Friend pY As Double
            ''' <summary>500 for 1:500.</summary>
            Friend pMaßstabsZahl As Double
            Friend pPapierBreite As Double
            Friend pPapierHoehe As Double
            ''' <summary>32-bit masks: bit i of entry k shows Valis layer 32 * k + i.</summary>
            Friend pLayerSettings As New List(Of Long)

            Friend Shared Function fromFields(ByVal Fields() As String) As ViewItem
                If Fields.Length < 6 OrElse Fields(0) = "" Then Return Nothing
                Dim Ret As New ViewItem
                Ret.pAusschnittName = Fields(0)
                Ret.pX = toDouble(Fields(1))
                Ret.pY = toDouble(Fields(2))
                Ret.pMaßstabsZahl = toDouble(Fields(3))
                Ret.pPapierBreite = toDouble(Fields(4))
                Ret.pPapierHoehe = toDouble(Fields(5))
                If Ret.pMaßstabsZahl <= 0 OrElse Ret.pPapierBreite <= 0 OrElse Ret.pPapierHoehe <= 0 Then Return Nothing
                For FieldNdx As Integer = 6 To Fields.Length - 1
                    Dim Mask As Long = Long.Parse(Fields(FieldNdx), System.Globalization.CultureInfo.InvariantCulture)
                    If Mask < 0 OrElse Mask > UInteger.MaxValue Then Return Nothing
                    Ret.pLayerSettings.Add(Mask)
                Next
                Return Ret
            End Function

            ''' <summary>
            ''' The title block border (closed polyline of the paper size at InsPnt), or as viewport the
            ''' data view of the paper size at InsPnt showing the model area from pX, pY at
            ''' 1:pMaßstabsZahl. Both on the ValisView layer, appended to LayoutBlock. Null on failure.
            ''' </summary>
            Public Function createCadEntity(ByRef TrAct As Autodesk.AutoCAD.DatabaseServices.Transaction, ByRef LayoutBlock As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, ByVal InsPnt As Autodesk.AutoCAD.Geometry.Point3d, ByVal asViewport As Boolean) As Autodesk.AutoCAD.DatabaseServices.ObjectId
                Dim Ret As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                Try
                    Dim LayID As Autodesk.AutoCAD.DatabaseServices.ObjectId = DwgConnect.createLayer(LayoutBlock.Database, TrAct, AppConstants.ValisAcadDefNames_PREFIX & AppConstants.ValisView_LayerName, AppConstants.ValisView_LayerColorIndex, True, -1)

                    If asViewport Then
                        Dim myVPO As New Autodesk.AutoCAD.DatabaseServices.Viewport()
                        myVPO.LayerId = LayID
                        myVPO.CenterPoint = New Autodesk.AutoCAD.Geometry.Point3d(InsPnt.X + pPapierBreite / 2, InsPnt.Y + pPapierHoehe / 2, InsPnt.Z)
                        myVPO.Width = pPapierBreite
                        myVPO.Height = pPapierHoehe
                        Ret = LayoutBlock.AppendEntity(myVPO)
                        TrAct.AddNewlyCreatedDBObject(myVPO, True)
                        ' One paper millimetre shows pMaßstabsZahl / 1000 metres.
                        myVPO.ViewCenter = New Autodesk.AutoCAD.Geometry.Point2d(pX + pPapierBreite / 2 * pMaßstabsZahl / 1000, pY + pPapierHoehe / 2 * pMaßstabsZahl / 1000)
                        myVPO.CustomScale = 1000 / pMaßstabsZahl
                    Else
                        Dim myBorder As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                        myBorder.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(InsPnt.X, InsPnt.Y), 0, 0, 0)
                        myBorder.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(InsPnt.X + pPapierBreite, InsPnt.Y), 0, 0, 0)
                        myBorder.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(InsPnt.X + pPapierBreite, InsPnt.Y + pPapierHoehe), 0, 0, 0)
                        myBorder.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(InsPnt.X, InsPnt.Y + pPapierHoehe), 0, 0, 0)
                        myBorder.Closed = True
                        myBorder.LayerId = LayID
                        Ret = LayoutBlock.AppendEntity(myBorder)
                        TrAct.AddNewlyCreatedDBObject(myBorder, True)
                    End If
                Catch ex As Exception
                    TORTERIOTools.TORTERIOMessaging.MessageAdd2("Error creating view '" & pAusschnittName & "' of the PLA file", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Err, False, Nothing)
                    Ret = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                End Try
                Return Ret
            End Function
        End Class
    End Class

#End Region

End Class

End Namespace
