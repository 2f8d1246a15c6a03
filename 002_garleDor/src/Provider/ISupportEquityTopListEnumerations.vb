' Returns top list enumerations as a Dictionary of string keys to string values.
Imports garleDor.Data
Imports System

Namespace Provider

    Public Interface ISupportEquityTopListEnumerations
        Function GetTopListEnumerations() As Dictionary(Of String, String)
    End Interface

End Namespace
