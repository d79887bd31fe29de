/*
 * Keeps the hook objects the add-in host passes in, so other code can fetch them by type. The
 * first instance to be initialized becomes the shared static manager and owns the hook list, and
 * later initializations only add their hook to that list if it is not already there. GetHook scans
 * the list in insertion order and returns the first match, while Shutdown clears the shared state.
 */
using ESRI.ArcGIS.Desktop.AddIns;
using System.Collections.Generic;
namespace AddGPSLayer.My.Internal
{
    [StartupObjectAttribute()]
    [System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class AddInStartupObject : AddInEntryPoint
    {
        private List<object> m_addinHooks;

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        protected override bool Initialize(object hook)
        {
            if (_sAddInHostManager == null)
            {
                _sAddInHostManager = this;
                m_addinHooks = new List<object>();
                m_addinHooks.Add(hook);
                return true;
            }
            else
            {
                if (!_sAddInHostManager.m_addinHooks.Contains(hook))
                    _sAddInHostManager.m_addinHooks.Add(hook);
                // Later instances return false and keep no list of their own, because their hook
                // is stored on the first instance's list.
                return false;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        protected override void Shutdown()
        {
            _sAddInHostManager = null;
            // With the static field cleared, GetHook returns null until Initialize runs again.
            m_addinHooks = null;
        }

        /// <summary>
        /// Used by My.Application extensions to dynamically locate and retrieve a hooked object of specified type
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static T GetHook<T>() where T : class
        {
            if (_sAddInHostManager != null)
            {
                foreach (object objHook in _sAddInHostManager.m_addinHooks)
                {
                    if (objHook is T)
                    {
                        return (T)objHook;
                    }
                }
            }
            return null;
        }

        private static AddInStartupObject _sAddInHostManager;

        public AddInStartupObject()
        {
        }

        public static AddInStartupObject GetThis()
        {
            return _sAddInHostManager;
        }
    }
}
