/*
 * Static accessors that reach ArcMap through the hook the add-in host was initialized with.
 * Application is looked up once through GetHook and cached in s_app, and every other property is
 * derived from it by casting, so each returns null when there is no hook or the hook lacks the
 * requested interface.
 */
namespace AddGPSLayer.My
{
    [global::Microsoft.VisualBasic.CompilerServices.StandardModule()]
    internal sealed class ArcMap
    {
        private static ESRI.ArcGIS.Framework.IApplication s_app;

        private static ESRI.ArcGIS.ArcMapUI.IDocumentEvents_Event s_docEvent;

        public static ESRI.ArcGIS.Framework.IApplication Application
        {
            get
            {
                // A null result is not remembered as a miss, so the lookup is retried on each
                // access until a hook is found.
                if (s_app == null)
                {
                    s_app = global::AddGPSLayer.My.Internal.AddInStartupObject.GetHook<ESRI.ArcGIS.ArcMapUI.IMxApplication>() as ESRI.ArcGIS.Framework.IApplication;
                }
                return s_app;
            }
        }

        public static ESRI.ArcGIS.ArcMapUI.IMxDocument Document
        {
            get
            {
                if (Application != null)
                {
                    return Application.Document as ESRI.ArcGIS.ArcMapUI.IMxDocument;
                }
                return null;
            }
        }

        public static ESRI.ArcGIS.ArcMapUI.IMxApplication ThisApplication
        {
            get
            {
                return Application as ESRI.ArcGIS.ArcMapUI.IMxApplication;
            }
        }

        public static ESRI.ArcGIS.Framework.IDockableWindowManager DockableWindowManager
        {
            get
            {
                return Application as ESRI.ArcGIS.Framework.IDockableWindowManager;
            }
        }

        public static ESRI.ArcGIS.ArcMapUI.IDocumentEvents_Event Events
        {
            get
            {
                // Unlike Application, this is recomputed on every access, so it reflects whatever
                // Application.Document returns at that moment.
                s_docEvent = Document as ESRI.ArcGIS.ArcMapUI.IDocumentEvents_Event;
                return s_docEvent;
            }
        }
    }
}
