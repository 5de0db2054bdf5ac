/*
 * Adapts the Windows Forms design-time collection editor to a command bar control collection. The
 * Add button can create only ADXIECommandBarButton items. CreateCollectionForm relabels and
 * rearranges the stock dialog so that it shows a single Close button. EditValue hands an edit to a
 * fresh editor when the form kept in collectionForm is already showing.
 */
using System;
using System.ComponentModel.Design;

namespace ObroVik.IE
{
    internal class ADXIECommandBarControlCollectionEditor : System.ComponentModel.Design.CollectionEditor
    {
        /// <summary>
        /// These are the types offered when the user adds an item. CreateNewItemTypes returns this
        /// one-element array, so the dialog can only create buttons.
        /// </summary>
        private System.Type[] types; 
        private System.Type collectionType;
        private System.ComponentModel.Design.CollectionEditor.CollectionForm collectionForm;

        public ADXIECommandBarControlCollectionEditor(System.Type type) : base (type)
        {
            this.collectionType  = type;
            this.types = new System.Type[] { typeof(ObroVik.IE.ADXIECommandBarButton)} ;
        }

        protected override Type[] CreateNewItemTypes()
        {
            return this.types;
        }

        public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, System.IServiceProvider provider, object val)
        {
            if(this.collectionForm != null && this.collectionForm.Visible)
            {
                // A separate editor with its own dialog takes the call, so the form that is
                // already visible is not opened a second time.
                ADXIECommandBarControlCollectionEditor ed = new ADXIECommandBarControlCollectionEditor(this.collectionType);
                return ed.EditValue(context, provider, val);
            }

            return base.EditValue (context, provider, val);
        }

        protected override System.ComponentModel.Design.CollectionEditor.CollectionForm CreateCollectionForm ()
        {
            System.ComponentModel.Design.CollectionEditor.CollectionForm form = base.CreateCollectionForm ();

            System.Windows.Forms.Form frm = form as System.Windows.Forms.Form;
            frm.Text = "ADXIECommandBarControl Collection Editor";

            // The code assumes the dialog's first child is the panel that holds the stock
            // controls. It finds those controls by their control names.
            System.Windows.Forms.Control mainControl =  frm.Controls[0];
            foreach (System.Windows.Forms.Control ctrl in mainControl.Controls)
            {
                switch (ctrl.Name)
                {
                    case "okCancelTableLayoutPanel" :
                        System.Windows.Forms.TableLayoutControlCollection tab = ctrl.Controls as System.Windows.Forms.TableLayoutControlCollection;
                        int width = ctrl.Width;
                        System.Windows.Forms.Control okButton = ctrl.Controls[0];
                        System.Windows.Forms.Control cancelButton = ctrl.Controls[1];
                        okButton.Text = "Close";
                        cancelButton.Visible = false;
                        // The OK and Cancel buttons are removed and added back with their columns
                        // swapped: Close goes to column 1 and the hidden Cancel to column 0. The
                        // width read before the moves is written back afterwards, so the panel
                        // ends at its original width.
                        tab.Remove(okButton);
                        tab.Remove(cancelButton);
                        tab.Add(okButton,1,0);
                        tab.Add(cancelButton,0,0);
                        ctrl.Width= width;
                        break;
                    case "membersLabel" :
                        ctrl.Text = "Controls";
                        break;
                }
            }

            // A sizable tool window border lets the user resize the dialog.
            frm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            return form;
        }
    }
}
