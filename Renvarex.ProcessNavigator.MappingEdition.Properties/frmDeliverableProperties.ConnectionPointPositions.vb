' Holds fixed connection point positions for a deliverable shape preview, and places the top-side
' point images when the top slider moves. A 1-based Collection of forty image controls is built,
' and four three-dimensional tables are filled, one per side, indexed by point count minus one,
' point number minus one and an enumPosAttr slot. Four getters turn 1-based counts into those
' indices. sldTop_Change reads the top table when optExternal is checked and otherwise spreads the
' points evenly. It also refuses slider values below the number of points already in use. The
' collection and tables have to be filled before the handler lays out points, since it reads both
' without checks of its own.
Imports Renvarex.ProcessNavigator.Common.Helper

Partial Friend Class frmDeliverableProperties
    Inherits System.Windows.Forms.Form

#Region "Top picture box"

#Region "Initialise connection point images collection"

    ''' <summary>
    ''' Gathers the forty image controls into one Collection so handlers can reach them by number
    ''' instead of by name. VB Collections are 1-based, so _imgConx_0 becomes item 1 and _imgConx_39
    ''' becomes item 40.
    ''' </summary>
    Private Sub InitialiseConxPointCollection()

        ' Replaces any earlier collection, so calling this again leaves forty items, not eighty.
        mImgConx = New Collection

        ' The order of these Add calls fixes each image's index. sldTop_Change drives items 1 to
        ' 10, which are _imgConx_0 to _imgConx_9, so reordering these lines would move different
        ' images.
        mImgConx.Add(_imgConx_0)
        mImgConx.Add(_imgConx_1)
        mImgConx.Add(_imgConx_2)
        mImgConx.Add(_imgConx_3)
        mImgConx.Add(_imgConx_4)
        mImgConx.Add(_imgConx_5)
        mImgConx.Add(_imgConx_6)
        mImgConx.Add(_imgConx_7)
        mImgConx.Add(_imgConx_8)
        mImgConx.Add(_imgConx_9)
        mImgConx.Add(_imgConx_10)
        mImgConx.Add(_imgConx_11)
        mImgConx.Add(_imgConx_12)
        mImgConx.Add(_imgConx_13)
        mImgConx.Add(_imgConx_14)
        mImgConx.Add(_imgConx_15)
        mImgConx.Add(_imgConx_16)
        mImgConx.Add(_imgConx_17)
        mImgConx.Add(_imgConx_18)
        mImgConx.Add(_imgConx_19)
        mImgConx.Add(_imgConx_20)
        mImgConx.Add(_imgConx_21)
        mImgConx.Add(_imgConx_22)
        mImgConx.Add(_imgConx_23)
        mImgConx.Add(_imgConx_24)
        mImgConx.Add(_imgConx_25)
        mImgConx.Add(_imgConx_26)
        mImgConx.Add(_imgConx_27)
        mImgConx.Add(_imgConx_28)
        mImgConx.Add(_imgConx_29)
        mImgConx.Add(_imgConx_30)
        mImgConx.Add(_imgConx_31)
        mImgConx.Add(_imgConx_32)
        mImgConx.Add(_imgConx_33)
        mImgConx.Add(_imgConx_34)
        mImgConx.Add(_imgConx_35)
        mImgConx.Add(_imgConx_36)
        mImgConx.Add(_imgConx_37)
        mImgConx.Add(_imgConx_38)
        mImgConx.Add(_imgConx_39)

    End Sub
#End Region

#Region "Initialise top, left, right and bottom connection point positions arrays"

    ''' <summary>
    ''' Fills the top-side table with one block per layout, from one to ten points. Block n-1 holds
    ''' n entries, and each entry has two attribute slots. Across a block, slot 0 climbs from point
    ''' to point, for example 98, 107, ... 176 for ten points. Slot 1 stays at c_lngDelTop in the
    ''' middle and rises to 33 to 40 toward the ends. Entries with a point number above the block's
    ''' count are never set here.
    ''' </summary>
    Private Sub InitialiseTopPos()

        'One connection point shape
        intTopPos(0, 0, 0) = c_lngDelBottom
        ' A single point is centred: the same constant as the middle point of the three, five,
        ' seven and nine point layouts.
        intTopPos(0, 0, 1) = c_lngDelTop


        'two connection point shape
        intTopPos(1, 0, 0) = 121
        ' With two points, the slot 0 values 121 and 153 sit symmetrically around the single-point
        ' position, and both points share c_lngDelTop in slot 1.
        intTopPos(1, 0, 1) = c_lngDelTop

        intTopPos(1, 1, 0) = 153
        intTopPos(1, 1, 1) = c_lngDelTop

        'three connection point shape
        intTopPos(2, 0, 0) = 113
        ' Outer points of a layout take a slot 1 value slightly off c_lngDelTop (34 here). The
        ' more points a layout has, the further its end points move (up to 40 with ten points),
        ' tracing a curve instead of a straight row.
        intTopPos(2, 0, 1) = 34

        intTopPos(2, 1, 0) = c_lngDelBottom
        intTopPos(2, 1, 1) = c_lngDelTop

        intTopPos(2, 2, 0) = 161
        intTopPos(2, 2, 1) = 34


        'four connection point shape
        intTopPos(3, 0, 0) = 108
        intTopPos(3, 0, 1) = 35

        intTopPos(3, 1, 0) = 127
        intTopPos(3, 1, 1) = c_lngDelTop

        intTopPos(3, 2, 0) = 147
        intTopPos(3, 2, 1) = c_lngDelTop

        intTopPos(3, 3, 0) = 166
        intTopPos(3, 3, 1) = 35

        'five connection point shape
        intTopPos(4, 0, 0) = c_lngDelHeight
        ' Each layout is symmetric about its middle. Here the outer slot 1 values are both 36, and
        ' the inner slot 0 values 121 and 153 repeat those of the two-point layout.
        intTopPos(4, 0, 1) = 36

        intTopPos(4, 1, 0) = 121
        intTopPos(4, 1, 1) = c_lngDelTop

        intTopPos(4, 2, 0) = c_lngDelBottom
        intTopPos(4, 2, 1) = c_lngDelTop

        intTopPos(4, 3, 0) = 153
        intTopPos(4, 3, 1) = c_lngDelTop

        intTopPos(4, 4, 0) = 169
        intTopPos(4, 4, 1) = 36

        'six connection point shape
        intTopPos(5, 0, 0) = 103
        intTopPos(5, 0, 1) = 38

        intTopPos(5, 1, 0) = 117
        intTopPos(5, 1, 1) = 33

        intTopPos(5, 2, 0) = 130
        intTopPos(5, 2, 1) = c_lngDelTop

        intTopPos(5, 3, 0) = 144
        intTopPos(5, 3, 1) = c_lngDelTop

        intTopPos(5, 4, 0) = 157
        intTopPos(5, 4, 1) = 33

        intTopPos(5, 5, 0) = 171
        intTopPos(5, 5, 1) = 38

        'seven connection point shape
        intTopPos(6, 0, 0) = 101
        intTopPos(6, 0, 1) = 38

        intTopPos(6, 1, 0) = 113
        intTopPos(6, 1, 1) = 34

        intTopPos(6, 2, 0) = 125
        intTopPos(6, 2, 1) = c_lngDelTop

        intTopPos(6, 3, 0) = c_lngDelBottom
        intTopPos(6, 3, 1) = c_lngDelTop

        intTopPos(6, 4, 0) = 149
        intTopPos(6, 4, 1) = c_lngDelTop

        intTopPos(6, 5, 0) = 161
        intTopPos(6, 5, 1) = 34

        intTopPos(6, 6, 0) = 173
        intTopPos(6, 6, 1) = 38

        'eight connection point shape
        intTopPos(7, 0, 0) = 100
        intTopPos(7, 0, 1) = 39

        intTopPos(7, 1, 0) = 111
        intTopPos(7, 1, 1) = 34

        intTopPos(7, 2, 0) = 121
        intTopPos(7, 2, 1) = c_lngDelTop

        intTopPos(7, 3, 0) = 132
        intTopPos(7, 3, 1) = c_lngDelTop

        intTopPos(7, 4, 0) = 142
        intTopPos(7, 4, 1) = c_lngDelTop

        intTopPos(7, 5, 0) = 153
        intTopPos(7, 5, 1) = c_lngDelTop

        intTopPos(7, 6, 0) = 163
        intTopPos(7, 6, 1) = 34

        intTopPos(7, 7, 0) = 174
        intTopPos(7, 7, 1) = 39

        'nine connection point shape
        intTopPos(8, 0, 0) = 99
        intTopPos(8, 0, 1) = 40

        intTopPos(8, 1, 0) = 108
        intTopPos(8, 1, 1) = 35

        intTopPos(8, 2, 0) = 118
        intTopPos(8, 2, 1) = 33

        intTopPos(8, 3, 0) = 127
        intTopPos(8, 3, 1) = c_lngDelTop

        intTopPos(8, 4, 0) = c_lngDelBottom
        intTopPos(8, 4, 1) = c_lngDelTop

        intTopPos(8, 5, 0) = 147
        intTopPos(8, 5, 1) = c_lngDelTop

        intTopPos(8, 6, 0) = 156
        intTopPos(8, 6, 1) = 33

        intTopPos(8, 7, 0) = 166
        intTopPos(8, 7, 1) = 35

        intTopPos(8, 8, 0) = 175
        intTopPos(8, 8, 1) = 40

        'ten connection point shape
        intTopPos(9, 0, 0) = 98
        intTopPos(9, 0, 1) = 40

        intTopPos(9, 1, 0) = 107
        intTopPos(9, 1, 1) = 36

        intTopPos(9, 2, 0) = 115
        intTopPos(9, 2, 1) = 33

        intTopPos(9, 3, 0) = 124
        intTopPos(9, 3, 1) = c_lngDelTop

        intTopPos(9, 4, 0) = 133
        intTopPos(9, 4, 1) = c_lngDelTop

        intTopPos(9, 5, 0) = 141
        intTopPos(9, 5, 1) = c_lngDelTop

        intTopPos(9, 6, 0) = 150
        intTopPos(9, 6, 1) = c_lngDelTop

        intTopPos(9, 7, 0) = 159
        intTopPos(9, 7, 1) = 33

        intTopPos(9, 8, 0) = 167
        intTopPos(9, 8, 1) = 36

        intTopPos(9, 9, 0) = 176
        intTopPos(9, 9, 1) = 40

    End Sub
#End Region

#Region "Initialise left positions"
    ''' <summary>
    ''' Fills the left-side table with the same [count-1, point-1, slot] shape as the top table.
    ''' Here slot 1 varies from point to point, for example 54, 61, ... 115 for ten points. Slot 0
    ''' stays near c_lngDelLeft in the middle and moves out to 75 to 84 at the ends.
    ''' </summary>
    Private Sub InitialiseLeftPos()

        'One connection point shape
        intLeftPos(0, 0, 0) = c_lngDelLeft
        ' A single left point takes the c_lngDelLeft slot 0 value and 85 in slot 1. The same pair
        ' is reused as the middle point of the odd-count layouts.
        intLeftPos(0, 0, 1) = 85


        'two connection point shape
        intLeftPos(1, 0, 0) = 75
        ' The two points sit at 72 and 97 in slot 1, symmetric around the single-point value 85.
        intLeftPos(1, 0, 1) = 72

        intLeftPos(1, 1, 0) = 75
        intLeftPos(1, 1, 1) = 97

        'three connection point shape
        intLeftPos(2, 0, 0) = 77
        intLeftPos(2, 0, 1) = 66

        intLeftPos(2, 1, 0) = c_lngDelLeft
        intLeftPos(2, 1, 1) = 85

        intLeftPos(2, 2, 0) = 77
        intLeftPos(2, 2, 1) = 103

        'four connection point shape
        intLeftPos(3, 0, 0) = 79
        intLeftPos(3, 0, 1) = 62

        intLeftPos(3, 1, 0) = 75
        intLeftPos(3, 1, 1) = 77

        intLeftPos(3, 2, 0) = 75
        intLeftPos(3, 2, 1) = 92

        intLeftPos(3, 3, 0) = 79
        intLeftPos(3, 3, 1) = 107

        'five connection point shape
        intLeftPos(4, 0, 0) = 80
        intLeftPos(4, 0, 1) = 60

        intLeftPos(4, 1, 0) = 75
        intLeftPos(4, 1, 1) = 72

        intLeftPos(4, 2, 0) = c_lngDelLeft
        intLeftPos(4, 2, 1) = 85

        intLeftPos(4, 3, 0) = 75
        intLeftPos(4, 3, 1) = 97

        intLeftPos(4, 4, 0) = 80
        intLeftPos(4, 4, 1) = 109

        'six connection point shape
        intLeftPos(5, 0, 0) = 81
        intLeftPos(5, 0, 1) = 58

        intLeftPos(5, 1, 0) = 76
        intLeftPos(5, 1, 1) = 69

        intLeftPos(5, 2, 0) = c_lngDelLeft
        intLeftPos(5, 2, 1) = 79

        intLeftPos(5, 3, 0) = c_lngDelLeft
        intLeftPos(5, 3, 1) = 90

        intLeftPos(5, 4, 0) = 76
        intLeftPos(5, 4, 1) = 100

        intLeftPos(5, 5, 0) = 81
        intLeftPos(5, 5, 1) = 111

        'seven connection point shape
        intLeftPos(6, 0, 0) = 82
        intLeftPos(6, 0, 1) = 57

        intLeftPos(6, 1, 0) = 77
        intLeftPos(6, 1, 1) = 66

        intLeftPos(6, 2, 0) = 75
        intLeftPos(6, 2, 1) = 75

        intLeftPos(6, 3, 0) = c_lngDelLeft
        intLeftPos(6, 3, 1) = 85

        intLeftPos(6, 4, 0) = 75
        intLeftPos(6, 4, 1) = 94

        intLeftPos(6, 5, 0) = 77
        intLeftPos(6, 5, 1) = 103

        intLeftPos(6, 6, 0) = 82
        intLeftPos(6, 6, 1) = 112

        'eight connection point shape
        intLeftPos(7, 0, 0) = 83
        intLeftPos(7, 0, 1) = 56

        intLeftPos(7, 1, 0) = 78
        intLeftPos(7, 1, 1) = 64

        intLeftPos(7, 2, 0) = 75
        intLeftPos(7, 2, 1) = 72

        intLeftPos(7, 3, 0) = c_lngDelLeft
        intLeftPos(7, 3, 1) = 80

        intLeftPos(7, 4, 0) = c_lngDelLeft
        intLeftPos(7, 4, 1) = 89

        intLeftPos(7, 5, 0) = 75
        intLeftPos(7, 5, 1) = 97

        intLeftPos(7, 6, 0) = 78
        intLeftPos(7, 6, 1) = c_lngDelHeight

        intLeftPos(7, 7, 0) = 83
        intLeftPos(7, 7, 1) = 113

        'nine connection point shape
        intLeftPos(8, 0, 0) = 83
        intLeftPos(8, 0, 1) = 55

        intLeftPos(8, 1, 0) = 79
        intLeftPos(8, 1, 1) = 62

        intLeftPos(8, 2, 0) = 76
        intLeftPos(8, 2, 1) = 70

        intLeftPos(8, 3, 0) = 75
        intLeftPos(8, 3, 1) = 77

        intLeftPos(8, 4, 0) = c_lngDelLeft
        intLeftPos(8, 4, 1) = 85

        intLeftPos(8, 5, 0) = 75
        intLeftPos(8, 5, 1) = 92

        intLeftPos(8, 6, 0) = 76
        intLeftPos(8, 6, 1) = 99

        intLeftPos(8, 7, 0) = 79
        intLeftPos(8, 7, 1) = 107

        intLeftPos(8, 8, 0) = 83
        intLeftPos(8, 8, 1) = 114

        'ten connection point shape
        intLeftPos(9, 0, 0) = 84
        intLeftPos(9, 0, 1) = 54

        intLeftPos(9, 1, 0) = 80
        intLeftPos(9, 1, 1) = 61

        intLeftPos(9, 2, 0) = 77
        intLeftPos(9, 2, 1) = 68

        intLeftPos(9, 3, 0) = 75
        intLeftPos(9, 3, 1) = c_lngDelLeft

        intLeftPos(9, 4, 0) = c_lngDelLeft
        intLeftPos(9, 4, 1) = 81

        intLeftPos(9, 5, 0) = c_lngDelLeft
        intLeftPos(9, 5, 1) = 88

        intLeftPos(9, 6, 0) = 75
        intLeftPos(9, 6, 1) = 95

        intLeftPos(9, 7, 0) = 77
        intLeftPos(9, 7, 1) = 101

        intLeftPos(9, 8, 0) = 80
        intLeftPos(9, 8, 1) = 108

        intLeftPos(9, 9, 0) = 84
        intLeftPos(9, 9, 1) = 115

    End Sub
#End Region

#Region "Initialise right positions"

    ''' <summary>
    ''' Fills the right-side table. In each entry, slot 1 matches the left table (for example 72 and
    ''' 97 for two points). Slot 0 mirrors the left values: left 75 to 84 becomes right 199 to 190,
    ''' so most left and right pairs add up to 274.
    ''' </summary>
    Private Sub InitialiseRightPos()

        'One connection point shape
        intRightPos(0, 0, 0) = c_lngDelRight
        ' The single right point pairs c_lngDelRight with the same slot 1 value, 85, as the single
        ' left point.
        intRightPos(0, 0, 1) = 85


        'two connection point shape
        intRightPos(1, 0, 0) = 199
        intRightPos(1, 0, 1) = 72

        intRightPos(1, 1, 0) = 199
        intRightPos(1, 1, 1) = 97

        'three connection point shape
        intRightPos(2, 0, 0) = 197
        intRightPos(2, 0, 1) = 66

        intRightPos(2, 1, 0) = c_lngDelRight
        intRightPos(2, 1, 1) = 85

        intRightPos(2, 2, 0) = 197
        intRightPos(2, 2, 1) = 103

        'four connection point shape
        intRightPos(3, 0, 0) = 195
        intRightPos(3, 0, 1) = 62

        intRightPos(3, 1, 0) = 199
        intRightPos(3, 1, 1) = 77

        intRightPos(3, 2, 0) = 199
        intRightPos(3, 2, 1) = 92

        intRightPos(3, 3, 0) = 195
        intRightPos(3, 3, 1) = 107

        'five connection point shape
        intRightPos(4, 0, 0) = 194
        intRightPos(4, 0, 1) = 60

        intRightPos(4, 1, 0) = 199
        intRightPos(4, 1, 1) = 72

        intRightPos(4, 2, 0) = c_lngDelRight
        intRightPos(4, 2, 1) = 85

        intRightPos(4, 3, 0) = 199
        intRightPos(4, 3, 1) = 97

        intRightPos(4, 4, 0) = 194
        intRightPos(4, 4, 1) = 109

        'six connection point shape
        intRightPos(5, 0, 0) = 191
        intRightPos(5, 0, 1) = 58

        intRightPos(5, 1, 0) = 198
        intRightPos(5, 1, 1) = 69

        intRightPos(5, 2, 0) = c_lngDelRight
        intRightPos(5, 2, 1) = 79

        intRightPos(5, 3, 0) = c_lngDelRight
        intRightPos(5, 3, 1) = 90

        intRightPos(5, 4, 0) = 198
        intRightPos(5, 4, 1) = 100

        intRightPos(5, 5, 0) = 191
        intRightPos(5, 5, 1) = 111

        'seven connection point shape
        intRightPos(6, 0, 0) = 192
        intRightPos(6, 0, 1) = 57

        intRightPos(6, 1, 0) = 197
        intRightPos(6, 1, 1) = 66

        intRightPos(6, 2, 0) = 199
        intRightPos(6, 2, 1) = 75

        intRightPos(6, 3, 0) = c_lngDelRight
        intRightPos(6, 3, 1) = 85

        intRightPos(6, 4, 0) = 199
        intRightPos(6, 4, 1) = 94

        intRightPos(6, 5, 0) = 197
        intRightPos(6, 5, 1) = 103

        intRightPos(6, 6, 0) = 192
        intRightPos(6, 6, 1) = 112

        'eight connection point shape
        intRightPos(7, 0, 0) = 191
        intRightPos(7, 0, 1) = 56

        intRightPos(7, 1, 0) = 196
        intRightPos(7, 1, 1) = 64

        intRightPos(7, 2, 0) = 199
        intRightPos(7, 2, 1) = 72

        intRightPos(7, 3, 0) = c_lngDelRight
        intRightPos(7, 3, 1) = 80

        intRightPos(7, 4, 0) = c_lngDelRight
        intRightPos(7, 4, 1) = 89

        intRightPos(7, 5, 0) = 199
        intRightPos(7, 5, 1) = 97

        intRightPos(7, 6, 0) = 196
        intRightPos(7, 6, 1) = c_lngDelHeight

        intRightPos(7, 7, 0) = 191
        intRightPos(7, 7, 1) = 113

        'nine connection point shape
        intRightPos(8, 0, 0) = 191
        intRightPos(8, 0, 1) = 55

        intRightPos(8, 1, 0) = 195
        intRightPos(8, 1, 1) = 62

        intRightPos(8, 2, 0) = 198
        intRightPos(8, 2, 1) = 70

        intRightPos(8, 3, 0) = 199
        intRightPos(8, 3, 1) = 77

        intRightPos(8, 4, 0) = c_lngDelRight
        intRightPos(8, 4, 1) = 85

        intRightPos(8, 5, 0) = 199
        intRightPos(8, 5, 1) = 92

        intRightPos(8, 6, 0) = 198
        intRightPos(8, 6, 1) = 99

        intRightPos(8, 7, 0) = 195
        intRightPos(8, 7, 1) = 107

        intRightPos(8, 8, 0) = 191
        intRightPos(8, 8, 1) = 114

        'ten connection point shape
        intRightPos(9, 0, 0) = 190
        intRightPos(9, 0, 1) = 54

        intRightPos(9, 1, 0) = 194
        intRightPos(9, 1, 1) = 61

        intRightPos(9, 2, 0) = 197
        intRightPos(9, 2, 1) = 68

        intRightPos(9, 3, 0) = 199
        intRightPos(9, 3, 1) = c_lngDelLeft

        intRightPos(9, 4, 0) = c_lngDelRight
        intRightPos(9, 4, 1) = 81

        intRightPos(9, 5, 0) = c_lngDelRight
        intRightPos(9, 5, 1) = 88

        intRightPos(9, 6, 0) = 199
        intRightPos(9, 6, 1) = 95

        intRightPos(9, 7, 0) = 197
        intRightPos(9, 7, 1) = 101

        intRightPos(9, 8, 0) = 194
        intRightPos(9, 8, 1) = 108

        intRightPos(9, 9, 0) = 190
        intRightPos(9, 9, 1) = 115

    End Sub
#End Region

#Region "Initialise bottom positions"

    ''' <summary>
    ''' Fills the bottom-side table. Slot 0 repeats the top table's values point for point. Slot 1
    ''' mirrors the top's curve: where the top table moves from c_lngDelTop to 33 to 40 at the ends,
    ''' the bottom moves from c_lngDelBottom to 136 to 129.
    ''' </summary>
    Private Sub InitialiseBottomPos()

        'One connection point shape
        intBottomPos(0, 0, 0) = c_lngDelBottom
        ' Slot 1 of the single bottom point, and of every middle bottom point, is c_lngDelBottom.
        ' This matches how the top table uses c_lngDelTop.
        intBottomPos(0, 0, 1) = c_lngDelBottom


        'two connection point shape
        intBottomPos(1, 0, 0) = 121
        intBottomPos(1, 0, 1) = c_lngDelBottom

        intBottomPos(1, 1, 0) = 153
        intBottomPos(1, 1, 1) = c_lngDelBottom

        'three connection point shape
        intBottomPos(2, 0, 0) = 113
        ' 134 here mirrors the top table's 34 for the same point: most top and bottom slot 1 pairs
        ' add up to 169.
        intBottomPos(2, 0, 1) = 134

        intBottomPos(2, 1, 0) = c_lngDelBottom
        intBottomPos(2, 1, 1) = c_lngDelBottom

        intBottomPos(2, 2, 0) = 161
        intBottomPos(2, 2, 1) = 134

        'four connection point shape
        intBottomPos(3, 0, 0) = 108
        intBottomPos(3, 0, 1) = 134

        intBottomPos(3, 1, 0) = 127
        intBottomPos(3, 1, 1) = c_lngDelBottom

        intBottomPos(3, 2, 0) = 147
        intBottomPos(3, 2, 1) = c_lngDelBottom

        intBottomPos(3, 3, 0) = 166
        intBottomPos(3, 3, 1) = 134

        'five connection point shape
        intBottomPos(4, 0, 0) = c_lngDelHeight
        intBottomPos(4, 0, 1) = 133

        intBottomPos(4, 1, 0) = 121
        intBottomPos(4, 1, 1) = c_lngDelBottom

        intBottomPos(4, 2, 0) = c_lngDelBottom
        intBottomPos(4, 2, 1) = c_lngDelBottom

        intBottomPos(4, 3, 0) = 153
        intBottomPos(4, 3, 1) = c_lngDelBottom

        intBottomPos(4, 4, 0) = 169
        intBottomPos(4, 4, 1) = 133

        'six connection point shape
        intBottomPos(5, 0, 0) = 103
        intBottomPos(5, 0, 1) = 131

        intBottomPos(5, 1, 0) = 117
        intBottomPos(5, 1, 1) = 136

        intBottomPos(5, 2, 0) = 130
        intBottomPos(5, 2, 1) = c_lngDelBottom

        intBottomPos(5, 3, 0) = 144
        intBottomPos(5, 3, 1) = c_lngDelBottom

        intBottomPos(5, 4, 0) = 157
        intBottomPos(5, 4, 1) = 136

        intBottomPos(5, 5, 0) = 171
        intBottomPos(5, 5, 1) = 131

        'seven connection point shape
        intBottomPos(6, 0, 0) = 101
        intBottomPos(6, 0, 1) = 131

        intBottomPos(6, 1, 0) = 113
        intBottomPos(6, 1, 1) = 135

        intBottomPos(6, 2, 0) = 125
        intBottomPos(6, 2, 1) = c_lngDelBottom

        intBottomPos(6, 3, 0) = c_lngDelBottom
        intBottomPos(6, 3, 1) = c_lngDelBottom

        intBottomPos(6, 4, 0) = 149
        intBottomPos(6, 4, 1) = c_lngDelBottom

        intBottomPos(6, 5, 0) = 161
        intBottomPos(6, 5, 1) = 135

        intBottomPos(6, 6, 0) = 173
        intBottomPos(6, 6, 1) = 131

        'eight connection point shape
        intBottomPos(7, 0, 0) = 100
        intBottomPos(7, 0, 1) = 130

        intBottomPos(7, 1, 0) = 111
        intBottomPos(7, 1, 1) = 135

        intBottomPos(7, 2, 0) = 121
        intBottomPos(7, 2, 1) = c_lngDelBottom

        intBottomPos(7, 3, 0) = 132
        intBottomPos(7, 3, 1) = c_lngDelBottom

        intBottomPos(7, 4, 0) = 142
        intBottomPos(7, 4, 1) = c_lngDelBottom

        intBottomPos(7, 5, 0) = 153
        intBottomPos(7, 5, 1) = c_lngDelBottom

        intBottomPos(7, 6, 0) = 163
        intBottomPos(7, 6, 1) = 135

        intBottomPos(7, 7, 0) = 174
        intBottomPos(7, 7, 1) = 130

        'nine connection point shape
        intBottomPos(8, 0, 0) = 99
        intBottomPos(8, 0, 1) = 129

        intBottomPos(8, 1, 0) = 108
        intBottomPos(8, 1, 1) = 134

        intBottomPos(8, 2, 0) = 118
        intBottomPos(8, 2, 1) = 136

        intBottomPos(8, 3, 0) = 127
        intBottomPos(8, 3, 1) = c_lngDelBottom

        intBottomPos(8, 4, 0) = c_lngDelBottom
        intBottomPos(8, 4, 1) = c_lngDelBottom

        intBottomPos(8, 5, 0) = 147
        intBottomPos(8, 5, 1) = c_lngDelBottom

        intBottomPos(8, 6, 0) = 156
        intBottomPos(8, 6, 1) = 136

        intBottomPos(8, 7, 0) = 166
        intBottomPos(8, 7, 1) = 134

        intBottomPos(8, 8, 0) = 175
        intBottomPos(8, 8, 1) = 129

        'ten connection point shape
        intBottomPos(9, 0, 0) = 98
        intBottomPos(9, 0, 1) = 129

        intBottomPos(9, 1, 0) = 107
        intBottomPos(9, 1, 1) = 133

        intBottomPos(9, 2, 0) = 115
        intBottomPos(9, 2, 1) = 136

        intBottomPos(9, 3, 0) = 124
        intBottomPos(9, 3, 1) = c_lngDelBottom

        intBottomPos(9, 4, 0) = 133
        intBottomPos(9, 4, 1) = c_lngDelBottom

        intBottomPos(9, 5, 0) = 141
        intBottomPos(9, 5, 1) = c_lngDelBottom

        intBottomPos(9, 6, 0) = 150
        intBottomPos(9, 6, 1) = c_lngDelBottom

        intBottomPos(9, 7, 0) = 159
        intBottomPos(9, 7, 1) = 136

        intBottomPos(9, 8, 0) = 167
        intBottomPos(9, 8, 1) = 133

        intBottomPos(9, 9, 0) = 176
        intBottomPos(9, 9, 1) = 129

    End Sub
#End Region

    ''' <summary>
    ''' Converts a 1-based point count and point number into the table's 0-based indices. For
    ''' example, GetTopPos(3, 1, attr) reads intTopPos(2, 0, attr). Valid calls use a count from 1
    ''' to 10 and a point number from 1 to that count. Other point numbers reach entries the
    ''' initialisers never set, or fall outside the array.
    ''' </summary>
    Private Function GetTopPos(ByVal intNumberOfPoints As Integer, ByVal intPointNumber As Integer, ByVal intPosAttr As enumPosAttr) As Integer
        ' The attribute is used directly as the third index, so the enumPosAttr members must map
        ' to the two filled slots.
        GetTopPos = intTopPos(intNumberOfPoints - 1, intPointNumber - 1, intPosAttr)
    End Function

    ''' <summary>
    ''' Same index conversion as GetTopPos, applied to the left-side table.
    ''' </summary>
    Private Function GetLeftPos(ByVal intNumberOfPoints As Integer, ByVal intPointNumber As Integer, ByVal intPosAttr As enumPosAttr) As Integer
        GetLeftPos = intLeftPos(intNumberOfPoints - 1, intPointNumber - 1, intPosAttr)
    End Function

    ''' <summary>
    ''' Same index conversion, applied to the right-side table.
    ''' </summary>
    Private Function GetRightPos(ByVal intNumberOfPoints As Integer, ByVal intPointNumber As Integer, ByVal intPosAttr As enumPosAttr) As Integer
        GetRightPos = intRightPos(intNumberOfPoints - 1, intPointNumber - 1, intPosAttr)

    End Function

    ''' <summary>
    ''' Same index conversion, applied to the bottom-side table.
    ''' </summary>
    Private Function GetBottomPos(ByVal intNumberOfPoints As Integer, ByVal intPointNumber As Integer, ByVal intPosAttr As enumPosAttr) As Integer
        GetBottomPos = intBottomPos(intNumberOfPoints - 1, intPointNumber - 1, intPosAttr)

    End Function

    ''' <summary>
    ''' Shows and places top-side connection point images to match the slider value. Images 1 to 10
    ''' of mImgConx serve the top side. The first value images are shown and placed, and the rest
    ''' are hidden. With optExternal checked, positions come from the top table; otherwise the
    ''' points are spaced evenly along a straight line.
    ''' </summary>
    Private Sub sldTop_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sldTop.ValueChanged
        ' Slider changes raised while the form is still being set up are ignored, so no layout or
        ' warning happens before the collection and data are ready.
        If IsInitialising = True Then Exit Sub

        Dim i As Integer
        Dim x As Integer
        Dim intSliderValue As Integer


        ' The slider may not drop below the number of top connection points already in use. For
        ' example, with 3 in use, an attempt to set 2 is pushed back to 3, the user is told to
        ' remove the connecting shapes first, and the layout is left unchanged.
        If GetSliderValue(sldTop) < mlngUsedConnectionPointsTop Then
            SetSliderValue(sldTop, mlngUsedConnectionPointsTop)
            gEventProgress.ReportEvent("There are " & Trim(CStr(mlngUsedConnectionPointsTop)) & " connection points being used on the top side." & vbCrLf & _
                            "Remove the connecting shapes before trying to set the connection points on this side.", ProcessNavigatorConstants.enumMessageType.trMessage)
            Exit Sub
        End If

        ' i indexes the 1-based Collection and rises in step with x. Both start at 1, so
        ' mImgConx(i) is always the x-th top image.
        i = 1
        intSliderValue = GetSliderValue(sldTop)

        ' All ten top images are visited on every change, so images beyond the new value get
        ' hidden even when the count shrinks. A slider value of 0 hides all ten, and no table
        ' lookup takes place.
        For x = 1 To 10
            ' Points numbered above the slider value are hidden. Their old positions are left as
            ' they were and are set again when they next become visible.
            If x > intSliderValue Then
                mImgConx(i).Visible = False
            Else
                mImgConx(i).Visible = True

                ' optExternal picks between the hand-tuned, curved positions in the table and a
                ' computed straight row.
                If optExternal.Checked = True Then
                    ' Both coordinates are read from the same top table entry, using a different
                    ' enumPosAttr slot for each.
                    mImgConx(i).Top = GetTopPos(intSliderValue, x, enumPosAttr.trTop)
                    mImgConx(i).Left = GetTopPos(intSliderValue, x, enumPosAttr.trLeft)
                Else
                    ' In the straight-row layout, every point shares c_lngDelTop, and only the
                    ' horizontal position varies.
                    mImgConx(i).Top = c_lngDelTop
                    ' Divides a 126-wide span starting at 74 into value+1 equal gaps and puts
                    ' point x at the end of the x-th gap. For example, with 5 points the gap is
                    ' 126/6 = 21, which gives 95, 116, 137, 158 and 179. A single point lands at
                    ' 74 + 63 = 137, the midpoint. Gaps that do not divide evenly give fractional
                    ' results, which are converted when assigned to Left.
                    mImgConx(i).Left = 74.0# + (126.0# / (intSliderValue + 1)) * x
                End If
            End If

            ' Advances to the next image together with x. Removing this would leave every
            ' iteration working on image 1.
            i = i + 1
        Next

    End Sub

#End Region

End Class
