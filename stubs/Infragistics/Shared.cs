// Stand-in for Infragistics.Shared: the resource customizer, which holds the grid's customized captions by name.
using System.Collections.Generic;

namespace Infragistics.Shared
{
    /// <summary>Customized captions by name (the grid shows no filter dialogs, so none is read back).</summary>
    public class ResourceCustomizer
    {
        private readonly Dictionary<string, string> _strings = new Dictionary<string, string>();
        public void SetCustomizedString(string name, string value) => _strings[name] = value;
    }

}
