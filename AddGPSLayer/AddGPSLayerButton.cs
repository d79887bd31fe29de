/*
 * Adds one GPS layer to the focus map of the current ArcMap document when the button is clicked,
 * and refuses with a warning if any layer already implements the GPS layer interface.
 */
using ESRI.ArcGIS.Desktop.AddIns;
using ESRI.ArcGIS.esriSystem;
using Microsoft.VisualBasic;
namespace AddGPSLayer
{
    public class AddGPSLayerButton : Button
    {
        public AddGPSLayerButton()
        {
        }

        protected override void OnClick()
        {
            ESRI.ArcGIS.ArcMapUI.IMxDocument document = My.ArcMap.Document;
            ESRI.ArcGIS.Carto.IMap focusMap = document.FocusMap;
            // A null UID applies no type filter and true recurses into group layers, so GPS layers
            // nested in groups are also found.
            ESRI.ArcGIS.Carto.IEnumLayer enumLayer = focusMap.Layers[null, true];
            enumLayer.Reset();
            ESRI.ArcGIS.Carto.ILayer layer = enumLayer.Next();
            while (layer != null)
            {
                if (layer is GPSLayer.IGPSLayer)
                {
                    Interaction.MsgBox("Layer already added", MsgBoxStyle.Exclamation);
                    return;
                }
                layer = enumLayer.Next();
            }
            focusMap.AddLayer(new GPSLayer.GPSLayerClass());
        }

        protected override void OnUpdate()
        {
        }
    }
}
