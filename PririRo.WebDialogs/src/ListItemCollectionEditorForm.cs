/*
 * Runs a modal Windows Forms editor over a semicolon-separated string of items. The constructor
 * splits the string into the list box. The text box and add button append trimmed, non-blank,
 * non-duplicate entries. The arrow buttons move the selected entry by rebuilding the whole list,
 * while sort and delete change it in place. Clicking OK joins the list back with semicolons into
 * ListItems, the result the caller reads, and Cancel leaves that field untouched.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Text;

namespace PririRo.WebDialogs
{
	/// <summary>
	/// Summary description for ListItemCollectionEditorForm.
	/// </summary>
	public class ListItemCollectionEditorForm : Form
	{
		/// <summary>
		/// Null until OK is clicked unless a caller assigns it; an empty list yields an empty
		/// string.
		/// </summary>
		public string ListItems;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.ListBox lbxListItems;
		private System.Windows.Forms.Button btnUp;
		private System.Windows.Forms.TextBox txtAdd;
		private System.Windows.Forms.Button btnDown;
		private System.Windows.Forms.Button btnAdd;
		private System.Windows.Forms.Button btnDelete;
		private System.Windows.Forms.Button btnSort;

		/// <summary>
		/// Loads a semicolon-separated string into the list box, one item per segment. A null
		/// string loads no items.
		/// </summary>
		public ListItemCollectionEditorForm (string pListItemsString)
		{
			InitializeComponent();
			string[] lListItems;
			int i;

			// fill our list with the ListItems
			if (pListItemsString != null && pListItemsString.Length > 0)
			{
				// Split keeps empty segments, so "a;;b" loads three items, the middle one blank.
				lListItems = pListItemsString.Split(';');
			}
			else
			{
				lListItems = new string[0];
			}
			for (i=0; i< lListItems.Length; i++)
			{
				lbxListItems.Items.Add(lListItems[i]);
			}
		}



		/// <summary>
		/// Lays out the controls and loads the arrow, add, delete and sort images from the form's
		/// resources; with ControlBox off the title bar has no close button, leaving OK and Cancel
		/// as the visible ways out.
		/// </summary>
		private void InitializeComponent()
		{
      System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(ListItemCollectionEditorForm));
			this.lbxListItems = new System.Windows.Forms.ListBox();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnUp = new System.Windows.Forms.Button();
			this.txtAdd = new System.Windows.Forms.TextBox();
			this.btnDown = new System.Windows.Forms.Button();
			this.btnAdd = new System.Windows.Forms.Button();
			this.btnDelete = new System.Windows.Forms.Button();
			this.btnSort = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lbxListItems
			// 
			this.lbxListItems.Anchor = (((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right);
			this.lbxListItems.Location = new System.Drawing.Point(8, 36);
			this.lbxListItems.Name = "lbxListItems";
			this.lbxListItems.ScrollAlwaysVisible = true;
			this.lbxListItems.Size = new System.Drawing.Size(194, 186);
			this.lbxListItems.TabIndex = 0;
			// 
			// btnOK
			// 
			this.btnOK.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnOK.DialogResult = DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(168, 232);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(64, 23);
			this.btnOK.TabIndex = 1;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
			this.btnCancel.DialogResult = DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(95, 232);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(64, 23);
			this.btnCancel.TabIndex = 2;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnUp
			// 
			this.btnUp.Anchor = (AnchorStyles.Top | AnchorStyles.Right);
			this.btnUp.BackColor = System.Drawing.SystemColors.Control;
			this.btnUp.Font = new System.Drawing.Font("Arial Black", 14F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnUp.ForeColor = System.Drawing.Color.DimGray;
			this.btnUp.Image = ((System.Drawing.Image)(resources.GetObject("btnUp.Image")));
			this.btnUp.Location = new System.Drawing.Point(208, 40);
			this.btnUp.Name = "btnUp";
			this.btnUp.Size = new System.Drawing.Size(25, 25);
			this.btnUp.TabIndex = 3;
			this.btnUp.Click += new System.EventHandler(this.btnUp_Click);
			// 
			// txtAdd
			// 
			this.txtAdd.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
			this.txtAdd.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.txtAdd.Location = new System.Drawing.Point(8, 8);
			this.txtAdd.Name = "txtAdd";
			this.txtAdd.Size = new System.Drawing.Size(176, 20);
			this.txtAdd.TabIndex = 4;
			this.txtAdd.Text = "";
			this.txtAdd.KeyPress += new KeyPressEventHandler(this.txtAdd_KeyPress);
			// 
			// btnDown
			// 
			this.btnDown.Anchor = (AnchorStyles.Top | AnchorStyles.Right);
			this.btnDown.BackColor = System.Drawing.SystemColors.Control;
			this.btnDown.Font = new System.Drawing.Font("Arial Black", 14F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnDown.ForeColor = System.Drawing.Color.DimGray;
			this.btnDown.Image = ((System.Drawing.Image)(resources.GetObject("btnDown.Image")));
			this.btnDown.Location = new System.Drawing.Point(208, 70);
			this.btnDown.Name = "btnDown";
			this.btnDown.Size = new System.Drawing.Size(25, 25);
			this.btnDown.TabIndex = 5;
			this.btnDown.Click += new System.EventHandler(this.btnDown_Click);
			// 
			// btnAdd
			// 
			this.btnAdd.Anchor = (AnchorStyles.Top | AnchorStyles.Right);
			this.btnAdd.BackColor = System.Drawing.SystemColors.Control;
			this.btnAdd.Font = new System.Drawing.Font("Arial Black", 16F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnAdd.ForeColor = System.Drawing.Color.Green;
			this.btnAdd.Image = ((System.Drawing.Image)(resources.GetObject("btnAdd.Image")));
			this.btnAdd.Location = new System.Drawing.Point(186, 8);
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Size = new System.Drawing.Size(20, 20);
			this.btnAdd.TabIndex = 6;
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// btnDelete
			// 
			this.btnDelete.Anchor = (AnchorStyles.Top | AnchorStyles.Right);
			this.btnDelete.BackColor = System.Drawing.SystemColors.Control;
			this.btnDelete.Font = new System.Drawing.Font("Arial Black", 13F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnDelete.ForeColor = System.Drawing.Color.FromArgb(((System.Byte)(192)), ((System.Byte)(0)), ((System.Byte)(0)));
			this.btnDelete.Image = ((System.Drawing.Image)(resources.GetObject("btnDelete.Image")));
			this.btnDelete.Location = new System.Drawing.Point(208, 151);
			this.btnDelete.Name = "btnDelete";
			this.btnDelete.Size = new System.Drawing.Size(25, 24);
			this.btnDelete.TabIndex = 7;
			this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
			// 
			// btnSort
			// 
			this.btnSort.Anchor = (AnchorStyles.Top | AnchorStyles.Right);
			this.btnSort.BackColor = System.Drawing.SystemColors.Control;
			this.btnSort.Font = new System.Drawing.Font("Arial Black", 14F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.btnSort.ForeColor = System.Drawing.Color.DimGray;
			this.btnSort.Image = ((System.Drawing.Image)(resources.GetObject("btnSort.Image")));
			this.btnSort.ImageAlign = System.Drawing.ContentAlignment.TopCenter;
			this.btnSort.Location = new System.Drawing.Point(208, 110);
			this.btnSort.Name = "btnSort";
			this.btnSort.Size = new System.Drawing.Size(25, 26);
			this.btnSort.TabIndex = 8;
			this.btnSort.Click += new System.EventHandler(this.btnSort_Click);
			// 
			// ListItemCollectionEditorForm
			// 
			this.AutoScale = false;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(242, 266);
			this.ControlBox = false;
			this.Controls.Add(this.btnSort);
			this.Controls.Add(this.btnDelete);
			this.Controls.Add(this.btnAdd);
			this.Controls.Add(this.btnDown);
			this.Controls.Add(this.txtAdd);
			this.Controls.Add(this.btnUp);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.lbxListItems);
			this.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.MaximizeBox = false;
			this.MaximumSize = new System.Drawing.Size(363, 404);
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(170, 261);
			this.Name = "ListItemCollectionEditorForm";
			this.SizeGripStyle = SizeGripStyle.Show;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "ListItem Collection Editor";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.ListItemCollectionEditorForm_Load);
			this.ResumeLayout(false);

		}
		#region Event Handlers
		private void txtAdd_KeyPress(object sender, KeyPressEventArgs e)
		{
			// add to the list box on a CR
			if (e.KeyChar == (char)Keys.Enter)
			{
				// Marking the key handled keeps the Enter from reaching the text box.
				e.Handled = true;
				if (txtAdd.Text.Trim() == "")
				{
					return;
				}
				// Contains compares with string equality, so the check is case-sensitive: "Apple"
				// and "apple" may both be added.
				if (lbxListItems.Items.Contains(txtAdd.Text.Trim()))
				{
					MessageBox.Show("'" + txtAdd.Text.Trim() + "' is already in the list.  Duplicates are not allowed.");
				}
				else
				{
					lbxListItems.Items.Add(txtAdd.Text.Trim());
				}
				// Clearing and refocusing lets the next entry be typed at once.
				txtAdd.Text = "";
				txtAdd.Focus();
				return;
			}
					
		}

		/// <summary>
		/// Follows the same rules as pressing Enter in the text box: blank input is ignored and
		/// duplicates are refused with a message.
		/// </summary>
		private void btnAdd_Click (object sender, System.EventArgs e)
		{
			if (txtAdd.Text.Trim() == "")
			{
				return;
			}
			if (lbxListItems.Items.Contains(txtAdd.Text.Trim()))
			{
				MessageBox.Show("'" + txtAdd.Text.Trim() + "' is already in the list.  Duplicates are not allowed.");
			}
			else
			{
				lbxListItems.Items.Add(txtAdd.Text.Trim());
			}
			txtAdd.Text = "";
			txtAdd.Focus();
		}


		private void btnUp_Click(object sender, System.EventArgs e)
		{
			// ignore if we are at the first item
			if (lbxListItems.SelectedIndex <= 0)
			{
				return;
			}

			ArrayList lNewList = new ArrayList();
			int i;
			string lSwapString = lbxListItems.SelectedItem.ToString();
			for(i = 0; i < (lbxListItems.Items.Count); i++)
			{
				if (i != lbxListItems.SelectedIndex)
				{
					lNewList.Add(lbxListItems.Items[i]);
				}
				else
				{
					// Inserting at i - 1 places the selected item ahead of its predecessor, which
					// is already added; for [a, b, c] with c selected the loop adds a and b, then
					// inserts c at 1, giving [a, c, b].
					lNewList.Insert(i - 1, lbxListItems.Items[i]);
				}						
			}
			lbxListItems.Items.Clear();
			for(i = 0; i < (lNewList.Count); i++)
			{
				lbxListItems.Items.Add(lNewList[i]);
			}
			// Clearing the list drops the selection, so the moved item is selected again by its
			// text.
			lbxListItems.SelectedItem = lSwapString;
			return;
		}

		private void btnDown_Click(object sender, System.EventArgs e)
		{
			// ignore if we are at the last item
			if (lbxListItems.SelectedIndex <= -1 || lbxListItems.SelectedIndex + 1 == lbxListItems.Items.Count)
			{
				return;
			}

			ArrayList lNewList = new ArrayList();
			int i;
			string lSwapString = lbxListItems.SelectedItem.ToString();
			for(i = 0; i < (lbxListItems.Items.Count); i++)
			{
				if (i != lbxListItems.SelectedIndex)
				{
					lNewList.Add(lbxListItems.Items[i]);
				}
				else
				{
					// Adds the next item before the selected one and skips it with i++; for [a, b,
					// c] with a selected the result is [b, a, c]. The guard above keeps i + 1 in
					// range.
					lNewList.Add(lbxListItems.Items[i + 1]);
					lNewList.Add(lbxListItems.Items[i]);
					i++;
				}
			}
			lbxListItems.Items.Clear();
			for(i = 0; i < (lNewList.Count); i++)
			{
				lbxListItems.Items.Add(lNewList[i]);
			}
			lbxListItems.SelectedItem = lSwapString;
			return;
		}
		/// <summary>
		/// Orders the items by their default comparer; repeated items are kept.
		/// </summary>
		private void btnSort_Click(object sender, System.EventArgs e)
		{
			int i;
			ArrayList lSortedList = new ArrayList();
			for(i = 0; i < (lbxListItems.Items.Count); i++)
			{
				lSortedList.Add(lbxListItems.Items[i]);
			}
			lSortedList.Sort();
			// Clearing the list also clears the selection, which is not restored after sorting.
			lbxListItems.Items.Clear();
			for(i = 0; i < (lSortedList.Count); i++)
			{
				lbxListItems.Items.Add(lSortedList[i]);
			}
		}

		private void btnDelete_Click(object sender, System.EventArgs e)
		{
			// With no selection the index is -1 and delete does nothing.
			if (lbxListItems.SelectedIndex > -1)
			{
				lbxListItems.Items.RemoveAt(lbxListItems.SelectedIndex);
			}
		}
		private void btnOK_Click (object sender, System.EventArgs e)
		{
			StringBuilder sb = new StringBuilder();
			for(int i = 0; i < (lbxListItems.Items.Count); i++)
			{
				sb.Append(lbxListItems.Items[i]);
				// The separator goes only between items, so [a, b] becomes "a;b" with no trailing
				// semicolon.
				if (i < lbxListItems.Items.Count - 1)
				{
					sb.Append(";");
				}
			}
			ListItems = sb.ToString();
			this.Close();
		}
		private void btnCancel_Click (object sender, System.EventArgs e)
		{
			this.Close();
		}





		#endregion

		private void ListItemCollectionEditorForm_Load(object sender, System.EventArgs e)
		{
		
		}
	}
}
