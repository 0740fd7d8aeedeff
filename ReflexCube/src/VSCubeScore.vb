Option Explicit On

Imports System.Collections
Imports ReflexClient.Common

''' -----------------------------------------------------------------------------
''' <summary>
''' Cube score base information. This base object is used to a cube
''' score of any value regardless of the underlaying value <see cref="VSCubeCell.Value" />
''' </summary>
<Serializable()> _
Public Class VSCubeScore
    Implements ICloneable

    Private mvarScoreType As eCubeScoreType
    ''' <summary>
    ''' Keys are Decimal minimum values and values are image indexes. The list keeps its keys
    ''' ascending, which GetImageIndex relies on. Entries added directly through RangeList must also
    ''' use Decimal keys so they compare with the others.
    ''' </summary>
    Private mvarRangeList As SortedList
    Private mvarBaseImageIndex As Integer

    Public Sub New()
        mvarScoreType = eCubeScoreType.Value
        mvarRangeList = New SortedList
        mvarBaseImageIndex = -1
    End Sub

    Public Property ScoreType() As eCubeScoreType
        Get
            Return mvarScoreType
        End Get
        Set(ByVal Value As eCubeScoreType)
            mvarScoreType = Value
        End Set
    End Property

    ''' <summary>
    ''' Pair of 'MinValue' and 'ImageIndex'.
    ''' <p>
    ''' 'ImageIndex' is the index of the image after wich all cells which equal or great than
    ''' the 'MinValue' will be painted.
    ''' </p>
    ''' <p>
    ''' <example>
    ''' Range(0)='0'  'ImageIndex' = 2 (red flag)
    ''' Range(50000)='1' 'ImageIndex' = 4 (orange flag)
    ''' Range(100000)='2' 'ImageIndex' =6 (green flag)
    ''' </example>
    ''' In the previous exemple :
    ''' </p><p>
    ''' <ul>
    ''' All values from '0' to '49999' will be painted with red flag image.
    ''' </ul><ul>
    ''' All values from '50000' to '99999' will be painted with a orange flag image.
    ''' </ul><ul>
    ''' All values from '100000' till the end will be painted with a green flag image.
    ''' </ul>
    ''' </p>
    ''' This property is important only in the case <see cref="ScoreType"/> is set to
    ''' <see cref="eCubeScoreType.ImageRangeValue " />
    ''' </summary>
    Public ReadOnly Property RangeList() As SortedList
        Get
            Return mvarRangeList
        End Get
    End Property

    ''' <summary>
    ''' When using the image list, the first <see cref="RangeList"/> : 'MinValue'='0' must be equal to the
    ''' image list index - 1. When adding a new 'Range' using the method <see cref="AddRange"/> the control
    ''' manage how to keep the order. If you decide to insert image on top of the list, the 
    ''' property <see cref="BaseImageIndex"/> indicate the index of the first image to be used
    ''' in a 'scoring'.
    ''' </summary>
    Public Property BaseImageIndex() As Integer
        Get
            Return mvarBaseImageIndex
        End Get
        Set(ByVal Value As Integer)
            mvarBaseImageIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Copy from a sour
    ''' </summary>
    Public Overridable Overloads Sub Copy(ByVal p_Source As VSCubeScore)
        Me.mvarScoreType = p_Source.ScoreType
        ' The clone is shallow, but its keys and values are boxed Decimal and Integer values.
        ' Adding a range to the copy therefore leaves the source unchanged.
        Me.mvarRangeList = CType(p_Source.mvarRangeList.Clone(), SortedList)
        Me.mvarBaseImageIndex = p_Source.BaseImageIndex
    End Sub

    ''' <summary>
    ''' Clone a copy of the current cube cell score.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        Dim loCubeScore As New VSCubeScore
        loCubeScore.Copy(Me)
        Return loCubeScore
    End Function

    ''' <summary>
    ''' Set the low range of the image index minValue. All values wich are
    ''' greater or equal to this minValue will take the image index.
    ''' </summary>
    Public Sub SetLowRange(ByVal p_ImageIndex As Integer)
        ' This is the smallest Decimal value, so every value reaches at least this range. A second
        ' call is ignored because AddRange keeps an existing key.
        AddRange(-79228162514264337593543950335D, p_ImageIndex)
    End Sub

    ''' <summary>
    ''' Add an element in a sorted list of range
    ''' </summary>
    Public Sub AddRange(ByVal p_MinValue As Decimal, ByVal p_ImageIndex As Integer)
        ' A duplicate minimum value is dropped silently and the first image index stays. To
        ' replace it, remove the key through RangeList first.
        If mvarRangeList.ContainsKey(p_MinValue) = False Then
            mvarRangeList.Add(p_MinValue, p_ImageIndex)
        End If
    End Sub

    ''' <summary>
    ''' Get the image index awaps to in the the value. Imagine that this function
    ''' is used when painting the cell.
    ''' </summary>
    ''' <param name="p_Valeur">The value to get the image index</param>
    ''' <returns> Return the image index of the greatest range inferior to the value</returns>
    ''' <remarks>
    ''' If the value is lower than the mininum range, then value -1 is returned
    ''' </remarks>
    Public Function GetImageIndex(ByVal p_Valeur As Decimal) As Integer
        Dim li_max, li_I As Integer
        Dim ll_ImageIndex As Integer = -1

        ' To know which image has to be applied to the value, search the index of the
        ' corresponding Range using a linear order of research : 
        ' keep in mind that the 'min value' is sorted and the first contains the lowest one.
        ' Research is canceled as soon a the value minRange is superior to the value
        li_max = mvarRangeList.Count - 1
        For li_I = 0 To li_max
            If p_Valeur < mvarRangeList.GetKey(li_I) Then Exit For
            ll_ImageIndex = CInt(mvarRangeList.GetByIndex(li_I))
        Next
        Return ll_ImageIndex
    End Function

End Class
