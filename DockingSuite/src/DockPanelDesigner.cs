using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;

namespace DockingSuite
{
	/// <summary>
	/// Designer class for DockPanels.
	/// </summary>
	class DockPanelDesigner : ParentControlDesigner
	{
		private DockPanel dockPanel;
		private DesignerVerb addTab;

		/// <summary>
		/// Create a new DockPanelDesigner.
		/// </summary>
		public DockPanelDesigner()
		{
			addTab = new DesignerVerb("&Add Tab", new EventHandler(OnAddTab));
		}

		/// <summary>
		/// Be owned by a DockHost.
		/// </summary>
		public override bool CanBeParentedTo(IDesigner parentDesigner)
		{
			return (parentDesigner.Component is DockHost);
		}

		private void OnAddTab(object sender, EventArgs e)
		{
			IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
			DesignerTransaction dt = host.CreateTransaction("Add Docked Control");

			DockControl control = (DockControl)host.CreateComponent(typeof(DockControl));
			dockPanel.Controls.Add(control);
			dockPanel.SelectedTab = control;

			dt.Commit();
		}

		/// <summary>
		/// Handle initialisation.
		/// </summary>
		public override void Initialize(IComponent component)
		{
			base.Initialize(component);
			dockPanel = (DockPanel)Control;
		}

		/// <summary>
		/// Handle verbs.
		/// </summary>
		public override DesignerVerbCollection Verbs
		{
			get
			{
				return new DesignerVerbCollection(new DesignerVerb[]{addTab});
			}
		}
	}
}
