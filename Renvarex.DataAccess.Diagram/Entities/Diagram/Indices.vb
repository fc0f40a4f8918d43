Namespace Entities.Diagram
' The values are those of Visio's type library (VisSectionIndices, VisRowIndices, ...), because the
' Visio engine passes them straight to Visio. Each value also stands under the vis* name that the
' callers written against Visio use.

''' <summary>
''' Shape sections. The geometry sections are FirstComponent to LastComponent.
''' </summary>
Public Enum SectionIndices As Short
    SectionObject = 1
    SectionFirstComponent = 10
    SectionLastComponent = 239
    SectionUser = 242
    SectionProp = 243

    visSectionObject = SectionObject
    visSectionFirstComponent = SectionFirstComponent
    visSectionUser = SectionUser
    visSectionProp = SectionProp
End Enum

''' <summary>
''' Rows of a section. User and geometry component rows start at 0; RowLast appends.
''' </summary>
Public Enum RowIndices As Short
    RowLast = -2
    RowFirst = 0
    RowUser = 0
    RowComponent = 0
    RowImage = 21

    visRowFirst = RowFirst
    visRowComponent = RowComponent
    visRowImage = RowImage
End Enum

''' <summary>
''' Cells of a row: shape data (Prop) columns, the user cell value, the geometry NoFill cell and
''' the image transparency.
''' </summary>
Public Enum CellIndices As Short
    CustPropsValue = 0
    CustPropsPrompt = 1
    CustPropsLabel = 2
    CustPropsFormat = 3
    CustPropsSortKey = 4
    CustPropsType = 5
    CustPropsInvis = 6
    CustPropsAsk = 7
    CustPropsLangID = 8
    CustPropsCalendar = 9
    UserValue = 0
    GeomNoFill = 0
    ImageTransparency = 6

    visCustPropsValue = CustPropsValue
    visCustPropsLabel = CustPropsLabel
    visCustPropsType = CustPropsType
    visCustPropsInvis = CustPropsInvis
    visUserValue = UserValue
    visCompNoFill = GeomNoFill
    visImageTransparency = ImageTransparency
End Enum

Public Enum UnitCodes As Short
    Number = 32
    Percent = 33

    visNumber = Number
    visPercent = Percent
End Enum

Public Enum RoundFlags As Short
    Round_Floor = 0
    Round = 1

    visRound = Round
End Enum

''' <summary>
''' The part of a connector a connection starts from.
''' </summary>
Public Enum FromParts
    Begin = 9
    [End] = 12

    visBegin = Begin
    visEnd = [End]
End Enum

Public Enum RowTags As Short
    [Default] = 0

    visTagDefault = [Default]
End Enum

''' <summary>
''' What a UniqueID read does: read the GUID, read it or make one, or delete it.
''' </summary>
Public Enum UniqueIDArgs As Short
    GetGUID = 0
    GetOrMakeGUID = 1
    DeleteGUID = 2

    visGetShapeID = GetGUID
End Enum
End Namespace
