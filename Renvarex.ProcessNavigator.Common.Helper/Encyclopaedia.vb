#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Encyclopaedia Class "
''' ---------------------------------------------------------------------------------------
''' <summary>
'''     A generic class to store typeless objects in a named-key collection. </summary>
''' <remarks>
'''     This is purely necessary as the scripting dictionary isn't supported in Microsoft
'''     Access 97 (and I don't want the users to have to load the scripting runtimes). </remarks>
''' ---------------------------------------------------------------------------------------
''' 
<System.Runtime.InteropServices.ComVisible(False)>
Public Class Encyclopaedia
    Implements System.Collections.IEnumerable

#Region " Member Variables "

    ''' <summary>
    ''' Keys are stored upper-cased. Positions are 1-based, and new items always go to the end.
    ''' </summary>
    Private mcolStore As New Collection

#End Region

#Region " Event Initialise "
#End Region

#Region " methods "

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Returns a count of the number of objects in the collection. </summary>
    ''' <value>
    '''     A count of the number of objects in the collection. </value>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public ReadOnly Property Count() As Integer
        Get
            Return mcolStore.Count()
        End Get
    End Property

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Returns the object stored against an upper-case representation of a given key. </summary>
    ''' <value>
    '''     The object stored against a given key (upper-cased). </value>
    ''' <param name="strKey">
    '''     The key to use to find the object in the collection. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Default Public ReadOnly Property Item(ByVal strKey As String) As Object
        Get
            ' Upper-cased to match how Add stores keys. A missing key throws rather than returning
            ' Nothing.
            Return mcolStore(UCase(strKey))
        End Get
    End Property

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Returns the object stored against a given index. </summary>
    ''' <value>
    '''     The object stored against a given index. </value>
    ''' <param name="intIndex">
    '''     The index to use to find the object in the collection. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Object
        Get
            ' Index runs from 1 to Count. Zero or anything above Count throws.
            Return mcolStore(intIndex)
        End Get
    End Property

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Returns the underlying <see cref="Microsoft.VisualBasic.Collection"/> used by
    '''     this encyclopaedia for storing items. </summary>
    ''' <value>
    '''     The underlying collection used by this encyclopaedia for storing items. </value>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public ReadOnly Property Items() As Collection
        Get
            ' Exposes the live store, so changes made through it take effect here. Anything added
            ' directly skips the upper-casing that Add applies.
            Return mcolStore
        End Get
    End Property

#End Region

#Region " methods "

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Adds an item to the collection. </summary>
    ''' <param name="objValue">
    '''     The object to be added to the collection. </param>
    ''' <param name="strKey">
    '''     The key to use to store the object in the collection. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Sub Add(ByVal objValue As Object, ByVal strKey As String)

        ' Adding a key that is already present throws, and nothing is stored.
        mcolStore.Add(objValue, UCase(strKey))

    End Sub

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Removes an item from the collection. </summary>
    ''' <param name="strKey">
    '''     The key of the item to be removed from the collection. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Sub Remove(ByVal strKey As String)

        ' Throws when the key is not present.
        mcolStore.Remove(UCase(strKey))

    End Sub

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Removes an item from the collection. </summary>
    ''' <param name="intIndex">
    '''     The index of the item to be removed from the collection. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Sub Remove(ByVal intIndex As Integer)

        ' Removing shifts every later item down one place, so indexes taken before this call no
        ' longer point at the same items.
        mcolStore.Remove(intIndex)

    End Sub

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Renames a key to another value. </summary>
    ''' <param name="strOldKey">
    '''     The key to be renamed. </param>
    ''' <param name="strNewKey">
    '''     The new key to be used. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Sub RenameKey(ByVal strOldKey As String, ByVal strNewKey As String)

        ' Read before removing so the object survives the key change. Example: with keys A, B, C,
        ' renaming "a" to "d" leaves B, C, D, so the item moves from index 1 to index 3.
        Dim objData As Object = mcolStore(UCase(strOldKey))

        mcolStore.Remove(UCase(strOldKey))
        ' If the new key is already in use, this Add throws after the Remove has already run.
        mcolStore.Add(objData, UCase(strNewKey))

    End Sub

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Renames a key associated with a given index to another value. </summary>
    ''' <param name="intIndexOfOldKey">
    '''     The key to be renamed. </param>
    ''' <param name="strNewKey">
    '''     The new key to be used. </param>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Sub RenameKey(ByVal intIndexOfOldKey As Integer, ByVal strNewKey As String)

        ' The index is 1-based. As with the keyed overload, the item is re-added at the end of the
        ' collection.
        Dim objData As Object = mcolStore(intIndexOfOldKey)

        mcolStore.Remove(intIndexOfOldKey)
        mcolStore.Add(objData, UCase(strNewKey))

    End Sub

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     Checks whether the <see cref="Encyclopaedia"/> contains an object stored
    '''     against a given key. </summary>
    ''' <param name="strKey">
    '''     The key to be checked. </param>
    ''' <returns>
    '''     True if the collection contains an object stored against the given key,
    '''     false otherwise. </returns>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function Contains(ByVal strKey As String) As Boolean
        Return mcolStore.Contains(strKey)
    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    '''     A function to return an <see cref="IEnumerator"/> for the internal collection.
    '''     This is required for the class to be enumerable (and hence for the For..Each construct to
    '''     work correctly). </summary>
    ''' <returns>
    '''     An <see cref="IEnumerator"/> for the internal collection. </returns>
    ''' ---------------------------------------------------------------------------------------
    ''' 
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' The enumerator yields the stored objects, not their keys.
        Return mcolStore.GetEnumerator
    End Function

#End Region

End Class
#End Region
