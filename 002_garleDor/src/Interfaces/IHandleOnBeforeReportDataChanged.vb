Imports garleDor.Data

Namespace Interfaces
    ''' <summary>
    ''' When the data linked to report changes this is the first call to enable the addin to modify the report appropriately before
    ''' the INotifyPropertyChanged event fired on the report. This enable addin like timeseries to change the PropertyInfoShells within
    ''' the report
    ''' </summary>
    Public Interface IHandleOnBeforeReportDataChanged
        ''' <summary>
        ''' Runs before PropertyChanged, so any shells altered here are the ones the report then
        ''' reads.
        ''' </summary>
        Sub OnBeforeReportDataChanged()
    End Interface
End Namespace
