/*
 * Runs ListItemCollectionEditor.EditValue against EditorHost, which plays the design host.
 * EditorHost reports the dialog being edited, shows the editor's real form modally, and works the
 * form through a test's steps once it appears. The tests reach the form's private controls by
 * reflection and click them, then compare the value EditValue returns with the edited list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Xunit;

namespace PririRo.WebDialogs.Tests
{
	public class ListItemCollectionEditorTests
	{
		[Fact]
		public void OkReturnsTheEditedItems()
		{
			var seen = new List<string>();
			var host = new EditorHost(Unlicensed.Dialog<DropDownDialog>(), form =>
			{
				ListBox list = Field<ListBox>(form, "lbxListItems");
				Action<string> click = name => Field<Button>(form, name).PerformClick();
				Action snapshot = () => seen.Add(string.Join(";", list.Items.Cast<object>()));
				Field<TextBox>(form, "txtAdd").Text = " c ";
				click("btnAdd");
				snapshot();
				Field<TextBox>(form, "txtAdd").Text = "a";
				// Armed before the click, because the duplicate warning blocks until it is closed.
				CloseMessageBoxes(form);
				click("btnAdd");
				snapshot();
				list.SelectedIndex = 2;
				click("btnUp");
				snapshot();
				list.SelectedIndex = 0;
				click("btnDown");
				snapshot();
				click("btnSort");
				snapshot();
				list.SelectedIndex = 1;
				click("btnDelete");
				snapshot();
				click("btnOK");
			});
			object value = new ListItemCollectionEditor().EditValue(host, host, "b;a");
			// Starting from b;a, " c " is trimmed and added, and "a" is refused as a duplicate.
			// Moving c up gives b;c;a and moving b down gives c;b;a. Sorting gives a;b;c, and
			// deleting index 1 leaves a;c.
			Assert.Equal(new[] { "b;a;c", "b;a;c", "b;c;a", "c;b;a", "a;b;c", "a;c" }, seen);
			Assert.Equal("a;c", value);
		}

		[Fact]
		public void ANullValueOpensEmptyAndRepeatedItemsSort()
		{
			var host = new EditorHost(Unlicensed.Dialog<DropDownDialog>(), form =>
			{
				Field<Button>(form, "btnSort").PerformClick();
				Field<Button>(form, "btnOK").PerformClick();
			});
			// A null value loads no items, so OK joins nothing and returns an empty string.
			Assert.Equal("", new ListItemCollectionEditor().EditValue(host, host, null));
			// "b;;a;" splits into b, empty, a and empty; sorting puts both empty items first,
			// giving ";;a;b".
			Assert.Equal(";;a;b", new ListItemCollectionEditor().EditValue(host, host, "b;;a;"));
		}

		[Fact]
		public void CancelKeepsTheOldValue()
		{
			var host = new EditorHost(Unlicensed.Dialog<ListBoxDialog>(), form =>
			{
				Field<TextBox>(form, "txtAdd").Text = "c";
				Field<Button>(form, "btnAdd").PerformClick();
				Field<Button>(form, "btnCancel").PerformClick();
			});
			// Cancel never assigns the form's result, so the value passed in comes back.
			Assert.Equal("b;a", new ListItemCollectionEditor().EditValue(host, host, "b;a"));
			Assert.True(host.Shown);
		}

		[Fact]
		public void AnyOtherInstanceGetsItsValueBackUntouched()
		{
			var host = new EditorHost(Unlicensed.Dialog<MessageDialog>(), form => { });
			Assert.Equal("b;a", new ListItemCollectionEditor().EditValue(host, host, "b;a"));
			// For a message dialog instance the value comes back without the form ever being
			// shown.
			Assert.False(host.Shown);
		}

		static T Field<T>(Form form, string name)
		{
			// The form's controls are private instance fields, read by name.
			return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
		}

		// The duplicate warning is a modal message box: a timer closes it once it is open.
		static void CloseMessageBoxes(Form editor)
		{
			var timer = new Timer { Interval = 200 };
			timer.Tick += (s, e) =>
			{
				// ToList copies the open forms first, since closing a form changes
				// Application.OpenForms during the loop.
				foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f != editor).ToList())
				{
					timer.Stop();
					open.Close();
				}
			};
			timer.Start();
		}

		/// <summary>
		/// The design host's side: the property's context and a Windows Forms editor service
		/// that shows the real form and works it through the given steps once it is shown.
		/// </summary>
		class EditorHost : ITypeDescriptorContext, IWindowsFormsEditorService
		{
			readonly object mInstance;
			readonly Action<Form> mSteps;
			public bool Shown;

			public EditorHost(object instance, Action<Form> steps)
			{
				mInstance = instance;
				mSteps = steps;
			}

			public DialogResult ShowDialog(Form form)
			{
				Shown = true;
				// The steps are hooked to Shown before ShowDialog, which blocks until the form
				// closes, so the steps must end with OK or Cancel.
				form.Shown += (s, e) => mSteps(form);
				return form.ShowDialog();
			}

			public object Instance { get { return mInstance; } }
			/// <summary>
			/// The editor service is the only one offered; any other type gets null.
			/// </summary>
			public object GetService(Type serviceType) { return serviceType == typeof(IWindowsFormsEditorService) ? this : null; }
			public IContainer Container { get { return null; } }
			public PropertyDescriptor PropertyDescriptor { get { return null; } }
			public void OnComponentChanged() { }
			public bool OnComponentChanging() { return true; }
			public void CloseDropDown() { }
			public void DropDownControl(Control control) { }
		}
	}
}
