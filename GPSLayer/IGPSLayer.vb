Imports ESRI.ArcGIS.Display
''' <summary>
''' Gives access to the display for repainting and accepts the chosen marker.
''' </summary>
Public Interface IGPSLayer

    Function GetDisplay() As IDisplay   'Needed to paint updates
    Sub SetSymbol(ByVal pMarkerSymbol As IMarkerSymbol)
End Interface
