''' <summary>
''' Moves an entry's value to a new key, overwriting anything already stored under that key.
''' </summary>
Friend Module DictionaryExtensions
    <System.Runtime.CompilerServices.Extension>
    Public Sub RenameKey(Of TKey, TValue)(dic As IDictionary(Of TKey, TValue), fromKey As TKey, toKey As TKey)
        Dim value = dic(fromKey)
        dic.Remove(fromKey)
        dic(toKey) = value
    End Sub
End Module
