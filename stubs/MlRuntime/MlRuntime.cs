// Stand-in for the MlRuntime multi-language run-time: forms subscribe to LanguageChanged, and
// BroadcastLanguageChanged (called after the UI culture changes) raises it for all of them.
using System;

namespace MlRuntime
{
    public class MlRuntime
    {
        public static event EventHandler LanguageChanged;

        public static void BroadcastLanguageChanged()
        {
            LanguageChanged?.Invoke(null, EventArgs.Empty);
        }
    }
}
