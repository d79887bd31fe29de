/*
 * Checks that clicking the add-in's toolbar button adds one GPS layer. Clicking again, or clicking
 * when a GPS layer sits inside a group layer, only shows "Layer already added" and leaves the
 * map's layers as they were. Click collects the texts of any message boxes the button opens and
 * closes them so the test can go on.
 */
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ArcMap;
using ESRI.ArcGIS.Geometry;
using Xunit;

namespace AddGPSLayer.Tests
{
    /// <summary>The add-in's button, loaded and clicked as the ArcMap stand-in does.</summary>
    public class AddGPSLayerButtonTests
    {
        /// <summary>Clicks the add-in's button, closing each message box it opens; gives their texts.</summary>
        private static List<string> Click(MainWindow window)
        {
            var texts = new List<string>();
            // A Windows Forms timer ticks on the UI message loop, which keeps running while a
            // modal box is open, so it can close the box that PerformClick is waiting on.
            var timer = new Timer { Interval = 150 };
            timer.Tick += (s, e) =>
            {
                // ToArray takes a copy first because closing a form changes Application.OpenForms
                // while it is being looped over.
                foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToArray())
                {
                    // Mono's message box keeps its text in this field.
                    texts.Add((string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box));
                    box.Close();
                }
            };
            timer.Start();
            // Single throws if the toolbar has no item with this text, or more than one.
            window.ToolBar.Items.Cast<ToolStripItem>().Single(i => i.Text == "AddGPSLayerButton").PerformClick();
            timer.Stop();
            return texts;
        }

        [Fact]
        public void ButtonAddsOneGPSLayerEvenWhenOneIsInAGroup()
        {
            var bounds = new Envelope();
            // These bounds span the full range of longitude and latitude in degrees.
            bounds.PutCoords(-180, -90, 180, 90);
            var window = new MainWindow(bounds);
            Assert.Empty(Click(window));
            Assert.Equal(new[] { "Layer already added" }, Click(window));
            Assert.IsType<GPSLayer.GPSLayerClass>(window.ArcMap.MxDocument.Map.LayerList.Single());

            var group = new GroupLayer();
            group.Add(new GPSLayer.GPSLayerClass());
            // The fresh map holds only the group, so the top-level GPS layer from the first part
            // is gone and the message can only come from the nested layer.
            window.ArcMap.MxDocument.Map = new Map();
            window.ArcMap.MxDocument.Map.AddLayer(group);
            Assert.Equal(new[] { "Layer already added" }, Click(window));
            Assert.Same(group, window.ArcMap.MxDocument.Map.LayerList.Single());
            window.Close();
        }
    }
}
