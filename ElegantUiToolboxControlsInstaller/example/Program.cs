// Plays the host's (Visual Studio's) part for PackageToolbox and nothing more: it creates the package,
// sites it with a service provider that offers a recording toolbox, raises ToolboxInitialized and then
// ToolboxUpgraded (IVsPackage.ResetDefaults, as the IDE does), and prints the toolbox after each.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio.Shell.Interop;
using OleServiceProvider = Microsoft.VisualStudio.OLE.Interop.IServiceProvider;

namespace ToolboxExample
{
    /// <summary>A toolbox: tabs of items, each item once per tab; records every add and remove.</summary>
    public class RecordingToolbox : IToolboxService
    {
        public readonly List<KeyValuePair<string, ToolboxItem>> Items = new List<KeyValuePair<string, ToolboxItem>>();
        public int Added, Removed;
        string selectedCategory = "General";

        public void AddToolboxItem(ToolboxItem toolboxItem, string category)
        {
            Added++;
            Console.WriteLine("  add    [" + category + "] " + toolboxItem.TypeName);
            foreach (var kv in Items) if (kv.Key == category && Same(kv.Value, toolboxItem)) return;
            Items.Add(new KeyValuePair<string, ToolboxItem>(category, toolboxItem));
        }
        public void AddToolboxItem(ToolboxItem toolboxItem) { AddToolboxItem(toolboxItem, selectedCategory); }
        public void RemoveToolboxItem(ToolboxItem toolboxItem, string category)
        {
            Removed++;
            Console.WriteLine("  remove " + (category == null ? "" : "[" + category + "] ") + toolboxItem.TypeName);
            Items.RemoveAll(kv => (category == null || kv.Key == category) && Same(kv.Value, toolboxItem));
        }
        // The framework's ToolboxItem.Equals: same type, assembly and display names. Mono's compares the
        // AssemblyName objects by reference, so two items made for one type never match there.
        static bool Same(ToolboxItem a, ToolboxItem b)
        {
            return a.TypeName == b.TypeName && a.AssemblyName.FullName == b.AssemblyName.FullName && a.DisplayName == b.DisplayName;
        }
        public void RemoveToolboxItem(ToolboxItem toolboxItem) { RemoveToolboxItem(toolboxItem, null); }
        public ToolboxItemCollection GetToolboxItems(string category)
        {
            var list = new List<ToolboxItem>();
            foreach (var kv in Items) if (category == null || kv.Key == category) list.Add(kv.Value);
            return new ToolboxItemCollection(list.ToArray());
        }
        public ToolboxItemCollection GetToolboxItems() { return GetToolboxItems((string)null); }
        public CategoryNameCollection CategoryNames
        {
            get
            {
                var names = new List<string>();
                foreach (var kv in Items) if (!names.Contains(kv.Key)) names.Add(kv.Key);
                return new CategoryNameCollection(names.ToArray());
            }
        }
        public string SelectedCategory { get { return selectedCategory; } set { selectedCategory = value; } }

        // Members the package does not use.
        public void AddCreator(ToolboxItemCreatorCallback creator, string format, IDesignerHost host) { throw new NotSupportedException(); }
        public void AddCreator(ToolboxItemCreatorCallback creator, string format) { throw new NotSupportedException(); }
        public void AddLinkedToolboxItem(ToolboxItem toolboxItem, string category, IDesignerHost host) { throw new NotSupportedException(); }
        public void AddLinkedToolboxItem(ToolboxItem toolboxItem, IDesignerHost host) { throw new NotSupportedException(); }
        public ToolboxItem DeserializeToolboxItem(object serializedObject, IDesignerHost host) { throw new NotSupportedException(); }
        public ToolboxItem DeserializeToolboxItem(object serializedObject) { throw new NotSupportedException(); }
        public ToolboxItem GetSelectedToolboxItem(IDesignerHost host) { return null; }
        public ToolboxItem GetSelectedToolboxItem() { return null; }
        public ToolboxItemCollection GetToolboxItems(string category, IDesignerHost host) { return GetToolboxItems(category); }
        public ToolboxItemCollection GetToolboxItems(IDesignerHost host) { return GetToolboxItems(); }
        public bool IsSupported(object serializedObject, ICollection filterAttributes) { return false; }
        public bool IsSupported(object serializedObject, IDesignerHost host) { return false; }
        public bool IsToolboxItem(object serializedObject, IDesignerHost host) { return serializedObject is ToolboxItem; }
        public bool IsToolboxItem(object serializedObject) { return serializedObject is ToolboxItem; }
        public void Refresh() { }
        public void RemoveCreator(string format, IDesignerHost host) { }
        public void RemoveCreator(string format) { }
        public object SerializeToolboxItem(ToolboxItem toolboxItem) { throw new NotSupportedException(); }
        public bool SetCursor() { return false; }
        public void SetSelectedToolboxItem(ToolboxItem toolboxItem) { }
        public void SelectedToolboxItemUsed() { }
    }

    /// <summary>The IDE's service provider as a package sees it (OLE IServiceProvider): it offers the toolbox only.</summary>
    public class HostServiceProvider : OleServiceProvider
    {
        const int S_OK = 0, E_NOINTERFACE = unchecked((int)0x80004002);
        readonly RecordingToolbox toolbox;
        public HostServiceProvider(RecordingToolbox toolbox) { this.toolbox = toolbox; }

        public int QueryService(ref Guid guidService, ref Guid riid, out IntPtr ppvObject)
        {
            ppvObject = IntPtr.Zero;
            if (guidService != typeof(IToolboxService).GUID) return E_NOINTERFACE;
            IntPtr unk = Marshal.GetIUnknownForObject(toolbox);
            try { return Marshal.QueryInterface(unk, ref riid, out ppvObject); }
            finally { Marshal.Release(unk); }
        }
    }

    public static class Program
    {
        public static int Main()
        {
            var toolbox = new RecordingToolbox();
            var package = new Elegant.Ui.ToolboxControlsInstaller.PackageToolbox();
            IVsPackage vsPackage = package;
            try
            {
                vsPackage.SetSite(new HostServiceProvider(toolbox));
            }
            catch (Exception ex)
            {
                // Siting runs the shell's thread checks, which need WPF (PresentationFramework); a
                // runtime without it (Mono) fails here. The package also answers GetService from its
                // own service container, so the toolbox is handed over there instead.
                Console.WriteLine("SetSite failed: " + ex.GetType().Name + ": " + ex.Message);
                Console.WriteLine("Toolbox service handed over through the package's IServiceContainer instead.");
                ((IServiceContainer)package).AddService(typeof(IToolboxService), toolbox);
            }

            bool ok = Raise(vsPackage, "ToolboxInitialized", __VSPKGRESETFLAGS.PKGRF_TOOLBOXITEMS);
            Print(toolbox);
            ok &= Raise(vsPackage, "ToolboxUpgraded", __VSPKGRESETFLAGS.PKGRF_TOOLBOXSETUP);
            Print(toolbox);
            vsPackage.Close();
            return ok ? 0 : 1;
        }

        static void Print(RecordingToolbox toolbox)
        {
            Console.WriteLine("Toolbox (" + toolbox.Added + " adds, " + toolbox.Removed + " removes):");
            foreach (string category in toolbox.CategoryNames)
            {
                Console.WriteLine("[" + category + "]");
                foreach (ToolboxItem item in toolbox.GetToolboxItems(category))
                    Console.WriteLine("  " + item.DisplayName + "  (" + item.TypeName + ")");
            }
        }

        // The IDE raises the package's toolbox events through IVsPackage.ResetDefaults.
        static bool Raise(IVsPackage vsPackage, string name, __VSPKGRESETFLAGS flag)
        {
            Console.WriteLine(name + ":");
            try
            {
                vsPackage.ResetDefaults((uint)flag);
                return true;
            }
            catch (Exception ex)
            {
                // Where the package's own code fails (Mono's System.Drawing.Design does not implement
                // ToolboxService.GetToolboxItems; the stand-in copied beside this program does).
                Console.WriteLine("  failed: " + ex.GetType().Name + ": " + ex.Message);
                return false;
            }
        }
    }
}
