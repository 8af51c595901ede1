''' <summary>
''' Wraps a tab control's page collection so pages read back as TabPageXP: the indexer casts each
''' stored page, and Add and AddRange take only TabPageXP before handing them to the base
''' collection.
''' </summary>
Public Class TabPageCollectionXP
    Inherits TabControl.TabPageCollection

    Public Sub New(ByVal tc As TabControl)
        MyBase.New(tc)
    End Sub

    Default Public Overloads Property Item(ByVal index As Integer) As TabPageXP
        Get
            Return CType(MyBase.Item(index), TabPageXP)
        End Get
        Set(ByVal Value As TabPageXP)
            MyBase.Item(index) = Value
        End Set
    End Property

    Overloads Public Sub Add(ByVal Value As TabPageXP)
        MyBase.Add(Value)
    End Sub
    Overloads Sub AddRange(ByVal pages() As TabPageXP)
        MyBase.AddRange(pages)
    End Sub
End Class
