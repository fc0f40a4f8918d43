' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 control arrays (ButtonArray, LabelArray, PanelArray,
' RadioButtonArray): the members the 001 wizard designers and forms call.
Imports System.ComponentModel

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>
    ''' A VB6 control array: controls set at an index by SetIndex, read back by index or asked for their index.
    ''' </summary>
    Public MustInherit Class BaseControlArray(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly m_colControls As New SortedDictionary(Of Short, T)

        ''' <summary>Raised when a control of the array is clicked; the sender is the control.</summary>
        Public Event Click As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            Me.New()
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
            m_colControls(Index) = o
            AddHandler o.Click, AddressOf OnControlClick
        End Sub

        Public Function GetIndex(ByVal o As T) As Short
            For Each l_objPair As KeyValuePair(Of Short, T) In m_colControls
                If l_objPair.Value Is o Then Return l_objPair.Key
            Next
            Return -1
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return m_colControls(Index)
            End Get
        End Property

        Public Function Count() As Short
            Return CShort(m_colControls.Count)
        End Function

        ''' <summary>
        ''' Only Click is passed on here, while the library's control arrays also raise the
        ''' controls' other events, such as DoubleClick, KeyDown and Enter.
        ''' </summary>
        Private Sub OnControlClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

    Public Class ButtonArray
        Inherits BaseControlArray(Of Button)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class LabelArray
        Inherits BaseControlArray(Of Label)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class PanelArray
        Inherits BaseControlArray(Of Panel)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits BaseControlArray(Of RadioButton)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

End Namespace
