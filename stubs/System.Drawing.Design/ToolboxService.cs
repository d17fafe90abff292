// Stand-in for the .NET Framework's System.Drawing.Design.dll, for the toolbox installer's example
// (ElegantUiToolboxControlsInstaller/example) only. The package calls
// System.Drawing.Design.ToolboxService.GetToolboxItems(Assembly, String), which Mono's System.Drawing.Design
// implements as throw NotImplementedException, so both toolbox events stopped there. This assembly has the
// framework's name, version (4.0.0.0) and public key (delay-signed) and is copied beside ToolboxExample.exe,
// where Mono loads it ahead of its installed one; the program (NORNETO) keeps Mono's own. It holds only the member
// the package uses. ToolboxItem, IToolboxService and ToolboxItemAttribute stay the framework's (System.Drawing,
// System).
using System.Collections;
using System.ComponentModel;
using System.Reflection;

namespace System.Drawing.Design
{
    public class ToolboxService
    {
        /// <summary>
        /// A ToolboxItem for each public, creatable (not abstract, public parameterless constructor) component
        /// type of the assembly that is not marked [ToolboxItem(false)]. The new code base (the package passes
        /// null) is not applied.
        /// </summary>
        public static ICollection GetToolboxItems(Assembly a, string newCodeBase)
        {
            ArrayList items = new ArrayList();
            foreach (Type type in a.GetTypes())
            {
                if (!type.IsPublic || type.IsAbstract || !typeof(IComponent).IsAssignableFrom(type) || type.GetConstructor(Type.EmptyTypes) == null)
                    continue;
                ToolboxItemAttribute attribute = (ToolboxItemAttribute)Attribute.GetCustomAttribute(type, typeof(ToolboxItemAttribute));
                if (attribute != null && attribute.Equals(ToolboxItemAttribute.None))
                    continue;
                items.Add(new ToolboxItem(type));
            }
            return items;
        }
    }
}
