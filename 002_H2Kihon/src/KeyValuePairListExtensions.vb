Imports System.Runtime.CompilerServices

''' <summary>
''' Lets a list of key/value pairs take {key, value} items in a collection initializer, where a key may stand more than
''' once (明細数量端数処理with有効桁ItemsList's items, whose names the code leaves empty).
''' </summary>
Friend Module KeyValuePairListExtensions

    <Extension()>
    Friend Sub Add(list As List(Of KeyValuePair(Of String, Integer)), key As String, value As Integer)
        list.Add(New KeyValuePair(Of String, Integer)(key, value))
    End Sub

End Module
