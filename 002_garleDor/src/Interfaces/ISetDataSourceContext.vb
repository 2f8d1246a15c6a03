' Accepts a DataSourceContext that the implementer can use.
Imports garleDor.Data

Namespace Interfaces
    Public Interface ISetDataSourceContext
        Sub SetDataSourceContext(e As DataSourceContext)
    End Interface

End Namespace
