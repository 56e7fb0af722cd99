' Holds one store record (ID, ZIP code, store text, distance) and orders such records by distance
' for sorting. StoreLocatorComparer casts both arguments to StoreLocatorData, so any collection it
' sorts must hold only that type. Distances of -1 go after all others, and the rest ascend.
Imports Microsoft.VisualBasic
Imports System.Collections

Class StoreLocatorData
    Private m_ID As Integer
    Private m_ZIPCode As String = ""
    Private m_Distance As Double
    Private m_Store As String = ""

    ''' <summary>
    ''' No checks are made, so any distance, including -1, is stored as given.
    ''' </summary>
    Public Sub New(ByVal myID As Integer, ByVal myZIPCode As String, ByVal myStore As String, ByVal myDistance As Double)
        m_ID = myID
        m_ZIPCode = myZIPCode
        m_Distance = myDistance
        m_Store = myStore
    End Sub


    Public Property MyId() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property

    Public Property MyZipCode() As String
        Get
            Return m_ZIPCode
        End Get
        Set(ByVal value As String)
            m_ZIPCode = value
        End Set

    End Property

    Public Property MyDistance() As Double
        Get
            Return m_Distance
        End Get
        Set(ByVal value As Double)
            m_Distance = value
        End Set
    End Property

    Public Property MyStore() As String
        Get
            Return m_Store
        End Get
        Set(ByVal value As String)
            m_Store = value
        End Set
    End Property
End Class

Class StoreLocatorComparer
    Implements IComparer

    Private Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        Dim returnValue As Integer
        Dim x1 As Double = DirectCast(x, StoreLocatorData).MyDistance
        Dim y1 As Double = DirectCast(y, StoreLocatorData).MyDistance

        ' A distance of exactly -1 sorts last. For example, distances 5, -1 and 2 sort as 2, 5,
        ' -1, and two -1 values compare equal.
        If x1 = -1 AndAlso y1 = -1 Then
            returnValue = 0
        ElseIf x1 = -1 Then
            returnValue = 1
        ElseIf y1 = -1 Then
            returnValue = -1
        Else
            ' If either distance is NaN, every test here is false, so returnValue keeps its
            ' default of 0.
            If x1 = y1 Then
                returnValue = 0
            Else
                If x1 > y1 Then
                    returnValue = 1
                ElseIf x1 < y1 Then
                    returnValue = -1
                Else
                End If
            End If
        End If

        Return returnValue

    End Function

End Class
