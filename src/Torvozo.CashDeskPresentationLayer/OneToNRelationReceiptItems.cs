/*
 * Shows, adds, opens and deletes the receipt item configurations of one kind, automatic or
 * on-demand, held by an IReceiptConfigurationWindowManager. The owning form calls
 * InitializeSpecificContextOfUsing to choose the manager and the kind; until then the handlers
 * return early and Items is null. Items routes reads and writes to the manager's array for the
 * chosen kind. Adds and deletes replace the whole array and then call UpdateItems, which rebuilds
 * the rows and decides the selection. Adding and opening show a modal FormReceiptItemConfiguration
 * offered only contexts not yet used in this list. Deletion spans two events: DeleteClicking
 * records the selected configurations, and DeleteClicked removes them from the array.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using TorvoZo.Windows.Forms;

namespace Torvozo.CashDeskPresentationLayer
{
	/// <summary>
	/// Zusammenfassung für OneToNRelationReceiptItems.
	/// </summary>
	internal class OneToNRelationReceiptItems : OneToNRelation
	{
		internal enum ManagedTypeEnum
		{
            Automatic, OnDemand
		}
		private IReceiptConfigurationWindowManager _configurationWindowManager;
		private ManagedTypeEnum _managedType;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Filled by DeleteClicking and emptied by DeleteClicked; it carries the selection between
		/// the two events.
		/// </summary>
		private List<ReceiptItemConfiguration> _selectedItemsBeforeDeletion = new List<ReceiptItemConfiguration>();

		public OneToNRelationReceiptItems()
		{
			InitializeComponent();
			this.AddClicked +=new EventHandler(OneToNRelationReceiptItems_AddClicked);
			this.OpenClicked +=new EventHandler(OneToNRelationReceiptItems_OpenClicked);
			this.DeleteClicking +=new CancelEventHandler(OneToNRelationReceiptItems_DeleteClicking);
			this.DeleteClicked +=new EventHandler(OneToNRelationReceiptItems_DeleteClicked);
		}

		internal void InitializeSpecificContextOfUsing(IReceiptConfigurationWindowManager receiptConfigurationWindowManager, 
			ManagedTypeEnum managedType)
		{
			this._configurationWindowManager = receiptConfigurationWindowManager;
			_managedType = managedType;
			// Fills the list at once from the manager's current array.
			UpdateItems();
		}

		/// <summary>
		/// Any kind other than OnDemand falls to the automatic array in both the getter and the
		/// setter.
		/// </summary>
		private ReceiptItemConfiguration[] Items
		{
			get 
			{
				if(_configurationWindowManager == null)
				{
					return null;
				}
				switch(_managedType)
				{
					case ManagedTypeEnum.OnDemand:
						return _configurationWindowManager.OnDemandConfigurations;
					default:
						return _configurationWindowManager.AutomaticConfigurations;
				}
			}
			set 
			{ 
				if(_configurationWindowManager != null)
				{
					switch(_managedType)
					{
						case ManagedTypeEnum.OnDemand:
							_configurationWindowManager.OnDemandConfigurations = value;
							break;
						default:
							_configurationWindowManager.AutomaticConfigurations = value;
							break;
					}
				}
			}
		}

		private void UpdateItems()
		{
			ListViewItem selectedOldItem = null;
			// Row count before the rebuild; comparing it with the new count tells an add or delete
			// apart from an in-place refresh.
			int oldCount = listViewSelection.Items.Count;

			List<ListViewItem> itemsToSet = new List<ListViewItem>();
			if(Items != null && Items.Length > 0)
			{
				int index = 0;
				foreach(ReceiptItemConfiguration item in Items)
				{
					index++;
					// Rows are numbered from 1, so the second item reads "2. context - template -
					// [printer]", built from each part's DisplayedName.
					string sDisplayedName = string.Format("{0}. {1} - {2} - [{3}]", 
						index.ToString(), item.Context.DisplayedName, item.Template.DisplayedName, item.Printer.DisplayedName);
					ListViewItem itemNew = new ListViewItem(new string[] {sDisplayedName});
					itemNew.Tag = item;
					// Matched against the row selected before the rebuild, so that selection can
					// move to the new row object.
					if(listViewSelection.SelectedItems.Count > 0 && listViewSelection.SelectedItems[0] != null 
						&& listViewSelection.SelectedItems[0].Tag != null && listViewSelection.SelectedItems[0].Tag is ReceiptItemConfiguration
						&& ((ReceiptItemConfiguration)listViewSelection.SelectedItems[0].Tag) == item)
					{
						selectedOldItem = itemNew;
					}
					itemsToSet.Add(itemNew);
				}
			}

			listViewSelection.Items.Clear();

			if(itemsToSet.Count > 0)
			{
				ListViewItem[] itemsSettingArray = new ListViewItem[itemsToSet.Count];
				itemsToSet.CopyTo(itemsSettingArray, 0);
				listViewSelection.Items.AddRange(itemsSettingArray);
			}
			if(listViewSelection.Items.Count > 0)
			{
				// When the count changed, the last row is selected; for 3 rows growing to 4 after
				// an add, index 3 (the new item) is selected. With an unchanged count the earlier
				// selection is kept, or the last row is selected if it is gone.
				if(oldCount != listViewSelection.Items.Count)
				{
					listViewSelection.SelectedIndices.Add(listViewSelection.Items.Count - 1);
				}
				else if(selectedOldItem != null && listViewSelection.Items.Contains(selectedOldItem))
				{
					listViewSelection.SelectedIndices.Add(listViewSelection.Items.IndexOf(selectedOldItem));
				}
				else
				{
					listViewSelection.SelectedIndices.Add(listViewSelection.Items.Count - 1);
				}
			}

			// Adding is allowed only while at least one available context is still unused by this
			// list.
			bool bAllowAdd = (GetAvailableContexts().Count > 0);
			if(this.AllowAdd != bAllowAdd)
			{
				this.AllowAdd = bAllowAdd;
			}
		}

		private void OneToNRelationReceiptItems_OpenClicked(object sender, EventArgs e)
		{
			// Opening needs exactly one selected row tagged with a configuration.
			if(_configurationWindowManager == null || listViewSelection.SelectedItems.Count != 1 
				|| listViewSelection.SelectedItems[0] == null || listViewSelection.SelectedItems[0].Tag == null 
				|| !(listViewSelection.SelectedItems[0].Tag is ReceiptItemConfiguration))
			{
				return;
			}
			Cursor cOld = Cursor;
			Cursor = Cursors.WaitCursor;
			ReceiptItemConfiguration currentItem = (ReceiptItemConfiguration)listViewSelection.SelectedItems[0].Tag;
			List<OneToOneRelationStruct> availableContexts = GetAvailableContexts();
			// GetAvailableContexts leaves out the item's own context because the item uses it, so
			// it is added back to let the dialog keep it.
			availableContexts.Add(currentItem.Context);

			using (FormReceiptItemConfiguration form = new FormReceiptItemConfiguration(_configurationWindowManager, 
				currentItem, availableContexts.ToArray()))
			{
				Form fDirectOwner = base.FindForm();
				if(fDirectOwner != null)
				{
					form.Owner = fDirectOwner;
				}
				form.CreateControl();
				// The wait cursor gives way to the default one while the modal dialog is shown;
				// afterwards DoEvents handles pending window messages before the list is
				// refreshed.
				Cursor = Cursors.Default;
				DialogResult result = form.ShowDialog(fDirectOwner);
				Cursor = Cursors.WaitCursor;
				Application.DoEvents();

				if (result == DialogResult.OK)
				{
					// Only the rows are rebuilt; Items is not reassigned here.
					UpdateItems();
				}
			}
			Cursor = cOld;
		}

		private void OneToNRelationReceiptItems_AddClicked(object sender, EventArgs e)
		{
			if(_configurationWindowManager == null)
			{
				return;
			}
			Cursor cOld = Cursor;
			Cursor = Cursors.WaitCursor;
			// Created before the dialog and dropped if the dialog is not confirmed with OK.
			ReceiptItemConfiguration item = new ReceiptItemConfiguration(_configurationWindowManager.ConfigurationModel);

			using (FormReceiptItemConfiguration form = new FormReceiptItemConfiguration(_configurationWindowManager, 
					   item, GetAvailableContexts().ToArray()))
			{
				Form fDirectOwner = base.FindForm();
				if(fDirectOwner != null)
				{
					form.Owner = fDirectOwner;
				}
				form.CreateControl();
				Cursor = Cursors.Default;
				DialogResult result = form.ShowDialog(fDirectOwner);
				Cursor = Cursors.WaitCursor;
				Application.DoEvents();

				if (result == DialogResult.OK)
				{
					List<ReceiptItemConfiguration> itemsNewArray = new List<ReceiptItemConfiguration>();
					if(Items != null)
					{
						itemsNewArray.AddRange(Items);
					}
					// Appended to a copy of the array, so the new item ends up last, and the copy
					// is written back through Items to the manager.
					itemsNewArray.Add(item);
					Items = itemsNewArray.ToArray();
					UpdateItems();
				}
			}
			Cursor = cOld;
		}

		private void OneToNRelationReceiptItems_DeleteClicking(object sender, CancelEventArgs e)
		{
			if(_configurationWindowManager == null)
			{
				return;
			}
			// Cleared first so that items recorded for an earlier deletion cannot be removed
			// again.
			_selectedItemsBeforeDeletion.Clear();
			if(listViewSelection.SelectedItems.Count > 0)
			{
				listViewSelection.FocusedItem = listViewSelection.SelectedItems[0];
				foreach(ListViewItem item in listViewSelection.SelectedItems)
				{
					if(item != null && item.Tag != null && item.Tag is ReceiptItemConfiguration)
					{
						_selectedItemsBeforeDeletion.Add((ReceiptItemConfiguration)item.Tag);
					}
				}
			}
		}

		private void OneToNRelationReceiptItems_DeleteClicked(object sender, EventArgs e)
		{
			// Nothing is removed unless DeleteClicking recorded at least one configuration.
			if(_configurationWindowManager == null || _selectedItemsBeforeDeletion.Count == 0)
			{
				return;
			}
			Cursor cOld = Cursor;
			Cursor = Cursors.WaitCursor;
			List<ReceiptItemConfiguration> itemsNewArray = new List<ReceiptItemConfiguration>();
			if(Items != null)
			{
				itemsNewArray.AddRange(Items);
			}
			foreach(ReceiptItemConfiguration item in _selectedItemsBeforeDeletion)
			{
				// List.Remove drops only the first matching entry for each recorded item.
				itemsNewArray.Remove(item);
			}
			_selectedItemsBeforeDeletion.Clear();
			Items = itemsNewArray.ToArray();
			UpdateItems();
			Cursor = cOld;
		}

		private List<OneToOneRelationStruct> GetAvailableContexts()
		{
			List<OneToOneRelationStruct> resultantList = new List<OneToOneRelationStruct>();
			// Returns an empty list when there is no manager or it has no available contexts.
			if(_configurationWindowManager != null && _configurationWindowManager.AvailableContexts != null)
			{
				// Used as a set of context keys; the values are ignored, and repeated keys simply
				// overwrite.
				Dictionary<string, string> alreadyContainedContexts = new Dictionary<string, string>();
				if(Items != null)
				{
					foreach (ReceiptItemConfiguration item in Items)
					{
						// Contexts are compared by the string form of their related object, not by
						// reference.
						alreadyContainedContexts[item.Context.RelatedObject.ToString()] = "";
					}
				}

				foreach (OneToOneRelationStruct possibleContextOfChoice in _configurationWindowManager.AvailableContexts)
				{
					if(!alreadyContainedContexts.ContainsKey(possibleContextOfChoice.RelatedObject.ToString()))
					{
						resultantList.Add(possibleContextOfChoice);
					}
				}
			}
			return resultantList;
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Detaches the four handlers attached in the constructor.
				this.AddClicked -=new EventHandler(OneToNRelationReceiptItems_AddClicked);
				this.OpenClicked -=new EventHandler(OneToNRelationReceiptItems_OpenClicked);
				this.DeleteClicking -=new CancelEventHandler(OneToNRelationReceiptItems_DeleteClicking);
				this.DeleteClicked -=new EventHandler(OneToNRelationReceiptItems_DeleteClicked);
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code		
		/// <summary> 
		/// Erforderliche Methode für die Designerunterstützung. 
		/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// listViewSelection
			// 
			this.listViewSelection.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.listViewSelection.Size = new System.Drawing.Size(317, 144);
			// 
			// OneToNRelationReceiptItems
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Customization = (TorvoZo.Windows.Forms.OneToNRelationCustomization)((TorvoZo.Windows.Forms.OneToNRelationCustomization.Adding | TorvoZo.Windows.Forms.OneToNRelationCustomization.Opening | TorvoZo.Windows.Forms.OneToNRelationCustomization.ReorderingAccepted));
			this.Name = "OneToNRelationReceiptItems";
			this.SelectedObjects = new object[0];
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

	}
}
