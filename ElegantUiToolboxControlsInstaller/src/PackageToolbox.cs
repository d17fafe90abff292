using System;
using System.Drawing.Design;
using System.Reflection;
using System.Runtime.InteropServices;

using Microsoft.VisualStudio.Shell;

using Elegant.Ui;


namespace Elegant.Ui.ToolboxControlsInstaller
{
	/// <summary>
	/// Registers a package that supplies toolbox items. ProvideToolboxItems(2) is the toolbox
	/// version, and raising it is what causes the ToolboxUpgraded event to fire.
	/// </summary>
	[PackageRegistration(UseManagedResourcesOnly=true)]
	[DefaultRegistryRoot("Software\\Microsoft\\VisualStudio\\8.0")]
	[Guid("4047259f-ec66-486d-bfb5-cf529666bc1d")]
    [ProvideToolboxItems(2)]
	[ProvideLoadKey("standard", "1.0", "Elegant UI", "ObraRen", 150)]
	public class PackageToolbox : Package
	{
		public PackageToolbox()
		{
			base.ToolboxInitialized += new System.EventHandler(PackageToolbox_ToolboxInitialized);
			base.ToolboxUpgraded += new System.EventHandler(PackageToolbox_ToolboxUpgraded);
		}


		#region Event Handlers

		/// <summary>
		/// Removes the items before adding them so that the items already in the toolbox are
		/// replaced by the current definitions and are not duplicated.
		/// </summary>
		private void PackageToolbox_ToolboxUpgraded(object sender, System.EventArgs e)
		{
			RemoveToolboxItems();
			InstallToolboxItems();
		}

		private void PackageToolbox_ToolboxInitialized(object sender, System.EventArgs e)
		{
			InstallToolboxItems();
		}

		#endregion


		#region Utils

		/// <summary>
		/// Removes the elegant controls in the toolbox
		/// This is needed for smooth update of the existing toolbox items (in VS .Net the changes in the items are not reflected in the toolbox. Removing first of all the toolbox items and then installing them, solves the problem)
		/// </summary>
		private void RemoveToolboxItems()
		{
			IToolboxService toolboxService = (IToolboxService)GetService(typeof(IToolboxService));

			Assembly assembly = typeof(Elegant.Ui.Control).Assembly;
			// ToolboxService.GetToolboxItems scans the assembly for types that can go in the
			// toolbox. Passing a null name means there is no filter on assembly name.
			foreach (ToolboxItem toolboxItem in ToolboxService.GetToolboxItems(assembly, null))
			{
				toolboxService.RemoveToolboxItem(toolboxItem);
			}

			assembly = typeof(Elegant.Ui.Ribbon).Assembly;
			foreach (ToolboxItem toolboxItem in ToolboxService.GetToolboxItems(assembly, null))
			{
				toolboxService.RemoveToolboxItem(toolboxItem);
			}
		}

		/// <summary>
		/// Installs the elegant controls in the toolbox
		/// </summary>
		private void InstallToolboxItems()
		{
			IToolboxService toolboxService = (IToolboxService)GetService(typeof(IToolboxService));

			Assembly assembly = typeof(Elegant.Ui.Control).Assembly;
			foreach (ToolboxItem toolboxItem in ToolboxService.GetToolboxItems(assembly, null))
			{
				// All items go under the one "Elegant UI" tab, and RemoveToolboxItems must match
				// this same set of items.
				toolboxService.AddToolboxItem(toolboxItem, "Elegant UI");
			}

			// The Ribbon assembly is scanned separately. If it is the same assembly as Control,
			// every item is added twice.
			assembly = typeof(Elegant.Ui.Ribbon).Assembly;
			foreach (ToolboxItem toolboxItem in ToolboxService.GetToolboxItems(assembly, null))
			{
				toolboxService.AddToolboxItem(toolboxItem, "Elegant UI");
			}
		}

		#endregion
	}
}
