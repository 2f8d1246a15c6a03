' Exposes a DataSourceContext together with an EnumDataSourceRoute value, both read-only to
' callers.
Imports garleDor.Addin
Imports garleDor.Data
Imports garleDor.Addin.AddInDataApplication

Namespace Interfaces
    Public Interface IDataSourceContext
        ReadOnly Property DataSourceContext As DataSourceContext
        ReadOnly Property DataSourceRoute As EnumDataSourceRoute
    End Interface
End Namespace
