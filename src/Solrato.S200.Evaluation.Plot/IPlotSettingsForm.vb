' Contract for a disposable settings form shown modally over a parent form for one plot.
Imports System.Windows.Forms

Public Interface IPlotSettingsForm
    Inherits IDisposable
    Function DoModal(ByVal parent As Form, ByVal plot As Plot) As DialogResult
    Sub Close()
End Interface
