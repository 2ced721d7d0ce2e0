/*
 * Tracks the controls that make up one dependent's page in a tab control. Editing the first or
 * last name relabels that page, a tool strip button removes the tab that hosts it, and
 * RemoveDependantTab drops the control references and detaches the page. The handlers read
 * tabControl2, tabPage and the name boxes, so those fields must be set before any of these events
 * fire.
 */
using System;
using System.Collections.Generic;

using FileHelpers;
using System.Windows.Forms;
using CalneLix;
using SignableFormsCommon;
using static LanraFen.ExtensionMethods;
using ApiServices.Models;

namespace LanraFen
{
    public class DependentControls
    {
        private Demographics oDemographics;
        private TabControl tabControl2;
        private NumericTextBox textBoxLiveWithDep;
        private Label labelLiveWithDep;
        private CheckBox checkBoxCareExpDep;
        private DateTimePicker dateTimePickerDOPDep;
        private Label labelDOBDep;
        private TextBox textBoxLastDep;
        private Label labelLastDep;
        private TextBox textBoxFirstDep;
        private Label labelFirstDep;
        private TextBox textBoxSSNDep;
        private Label labelSSBDep;
        private Panel panelDependent;
        private TabPage tabPage;
        private int iIndex = -1;
        string dependantName = "";

        public DependentControls()
        {
            
        }      
            
        private void TextBoxFirstDep_TextChanged(object sender, EventArgs e)
        {
            var tp = tabControl2.TabPages[tabControl2.SelectedIndex];
            // The caption is the first name, one space, the last name, then three trailing spaces,
            // so "Ann" and "Lee" give "Ann Lee   ". Both boxes are read so the caption stays whole
            // whichever one changed.
            string tabtext = textBoxFirstDep.Text + " " + textBoxLastDep.Text + "   ";
            tabPage.Text = tabtext;
        }

        private void TextBoxLastDep_TextChanged(object sender, EventArgs e)
        {
            var tp = tabControl2.TabPages[tabControl2.SelectedIndex];
            // Same caption rule as the first-name handler, so editing either box gives the same
            // tab label.
            string tabtext = textBoxFirstDep.Text + " " + textBoxLastDep.Text + "   ";
            tabPage.Text = tabtext;

        }

        void ToolStripButton_Click(object sender, EventArgs e)
        {
            // Walks from the clicked button to its owning tool strip and then to the TabPage that
            // parents it. The casts throw InvalidCastException if the strip sits in any other
            // container.
            ToolStripButton button = (ToolStripButton)sender;
            ToolStrip toolStrip = button.Owner;
            TabPage tab = (TabPage)toolStrip.Parent;
            tabControl2.TabPages.Remove(tab);
        }

        public void RemoveDependantTab()
        {
            try
            {
                
                textBoxLiveWithDep = null;
                labelLiveWithDep = null;
                checkBoxCareExpDep = null;
                dateTimePickerDOPDep = null;
                labelDOBDep = null;
                textBoxLastDep = null;
                labelLastDep = null;
                textBoxFirstDep = null;
                labelFirstDep = null;
                textBoxSSNDep = null;
                labelSSBDep = null;
                panelDependent = null;
                // The references are cleared before the page is taken off tabControl2. Any
                // exception here is shown in a message box instead of being passed to the caller.
                tabControl2.Controls.Remove(tabPage);                             
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
    }
}
