/*
 * A WinForms user control that shows a compact device status area in the NE107 style: a status
 * icon inside a border, state, category and detail texts, the selected measurement value, and the
 * device's SIL mode. The state machine in csm raises StateChanged, possibly off the UI thread. The
 * handler moves the call to the UI thread, caches the arguments, rebuilds the measurement menu if
 * the translated language id changed, then lets UpdateStatusInfo set texts, icons, cursors and
 * visibility. SetLanguage reruns translation and replays the cached state. The offline flag set
 * during updates gates the tooltip, cursors, click handlers and menu items.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using MIDETRA.DTM.PrivateFunctions;
using System.IO;
using System.Collections;
using NE107Communication;
using System.Collections.Generic;
using NE107Info;
using JALDETO.GUI;
using Language;

namespace NE107Controls
{
    /// <summary>
    /// Status area control driven by the state machine in csm; all images are loaded from files
    /// under the application path, so a missing resource file makes Image.FromFile throw.
    /// </summary>
    public class NE107IdentAreaControl : NE107CommControl
    {
        #region members
        private String m_appPath = null;
        /// <summary>
        /// True when the highest-priority category of the first raised event group is the OK
        /// category, or when no group is raised and the state is UPDATED; selects the OK display
        /// and makes the measurement value meaningful.
        /// </summary>
        private bool deviceOK = false;
        /// <summary>
        /// Set true only by StatusState.UPDATED and false by OFFLINE or FAILED; READING, other
        /// states and blocked cyclic updates leave it unchanged, so the previous display mode
        /// carries over.
        /// </summary>
        private bool showStatus = false;
        /// <summary>
        /// Starts true and is set true again for blocked cyclic updates and OFFLINE, false for
        /// every other state; while true, clicks are ignored, menu items are disabled, cursors show
        /// No and the no-connection tooltip is shown.
        /// </summary>
        private bool offline = true;
        /// <summary>
        /// Translated value of TEXTREF_LANGID from the last menu build; starting at null makes the
        /// first ChangeTexts build the menu unless the translated id is null too.
        /// </summary>
        protected string m_lastLangId = null;
        Color standardForeColor;
        /// <summary>
        /// The last state that was set by the state machine's event
        /// </summary>
        protected StatusState m_lastStatusState;
        /// <summary>
        /// The last statusInfo that was set by the state machine's event
        /// </summary>
        protected InformationSet m_lastStatusInfo;
        /// <summary>
        /// The last measurementValueInfo that was set by the state machine's event
        /// </summary>
        protected MeasurementValueInfo m_lastMeasValueInfo;
        /// <summary>
        /// The last blockCyclicupdate that was set by the state machine's event
        /// </summary>
        protected bool m_lastBlockCyclicUpdate;
        /// <summary>
        /// May be null, in which case the SIL icon and label are hidden and their texts are empty.
        /// </summary>
        protected SILStatus m_SILStatus = null;
        protected JALDETO.GUI.CJaldetoPrivateGUITranslator m_translator = null;
        private PictureBox m_borderPictureBox;
        private Label m_measurementValueLabel;
        private Label m_categoryLabel;
        private Label m_detailsLabel;
        private Label m_stateLabel;
        private PictureBox m_statusIcon;
        private ContextMenu m_selectContextMenu;
        protected string m_toolTipText;
        private ToolTip m_toolTip;
        private ToolTip m_SILToolTip;

        /// <summary>
        /// Indexed by (int)DeviceSilMode; entries that are empty produce no image, so the icon is
        /// cleared for those modes.
        /// </summary>
        private string[] SILImages = { "", "Resources/SIL_SafeOperation.png", "Resources/SIL_SafeConfiguration.png", "" };
        private string[] SILLabelTextKeys = { "", "$SIL_MODE_SAFEOPERATION_KEY", "$SIL_MODE_SAFECONFIGURATION_KEY", "" };
        private string[] SILTooltipTextKeys = { "", "$SIL_SAFEOPERATION_TOOLTIP_KEY", "$SIL_MODE_SAFECONFIGURATION_TOOLTIP_KEY", "" };
        #endregion

        /// <summary>
        /// Builds only the child controls; the translator, tooltips, images and application path
        /// set by the other constructor stay unset.
        /// </summary>
        public NE107IdentAreaControl()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Constructor for Ident Area Control
        /// </summary>
        /// <param name="a_csm">The state machine class that is used for updating the values and publish
        /// an update event</param>
        /// <param name="a_args">The arguments needed to communicate with the dtm service</param>
        /// <param name="a_env">The dtm application environment</param>
        public NE107IdentAreaControl(ICommStateMachine a_csm, IFunctionArgument[] a_args,
            IAppEnvironment a_env)
            : base(a_csm, a_args, a_env, 19u)
        {
            InitializeComponent();
            // Base directory that every image path in this control is combined with.
            m_appPath = a_env.AppPath;

            deviceOK = false;
            showStatus = false;
            offline = true;
            m_lastLangId = null;
            m_toolTipText = "";

            // The same manufacturer color is kept so a blocked or updated display can restore the
            // state label's color.
            standardForeColor = ManufacturerInfo.IdentificationAreaForeColor;
            m_stateLabel.ForeColor = standardForeColor;
            m_measurementValueLabel.ForeColor = standardForeColor;
            m_categoryLabel.ForeColor = standardForeColor;
            m_detailsLabel.ForeColor = standardForeColor;

            // Get the image for the background of the ident area from the resource file
            string backgroundStr = System.IO.Path.Combine(m_appPath, "Resources/NE107_Background.png" );
            m_borderPictureBox.Image = Image.FromFile(backgroundStr);
            // Get the dropdown icon
            string selectStr = System.IO.Path.Combine(m_appPath, "Resources/NE107_Select.png" );
            m_selectPictureBox.Image = Image.FromFile(selectStr);

            m_SILIcon.Visible = false;
            // The SIL icon starts hidden with the dropdown image; UpdateSILStatus replaces both
            // image and visibility on the first update.
            m_SILIcon.Image = Image.FromFile(selectStr);

            //Create the tooltip
            m_toolTip = new ToolTip();
            // Delay for displaying the ToolTip (in milliseconds) 
            m_toolTip.InitialDelay = 0;
            // Delay for displaying tool tip after pointed moved (0 means never).
            m_toolTip.ReshowDelay = 0;
            // Avoid having delay     
            m_toolTip.ShowAlways = true;

            //Create the SIL tooltip
            m_SILToolTip = new ToolTip();
            // Delay for displaying the ToolTip (in milliseconds) 
            m_SILToolTip.InitialDelay = 0;
            // Delay for displaying tool tip after pointed moved (0 means never).
            m_SILToolTip.ReshowDelay = 0;
            // Avoid having delay     
            m_SILToolTip.ShowAlways = true;

            // Dictionaries must be added before RunTranslation so that the run covers the NE107
            // and library texts.
            m_translator = new JALDETO.GUI.CJaldetoPrivateGUITranslator(a_env, "DTMDataModel", false);
            m_translator.AddDictionaryFile(Constants.NE107_DICTIONARY);
            m_translator.AddDictionaryFile("DTMLibDictionary");
            m_translator.RunTranslation(a_env.Language);

            // Builds the measurement dropdown menu for the initial language before SetLanguage
            // replays the (still default) cached state.
            ChangeTexts();

            SetLanguage(AppEnvironment.Language);
        }
        #region members
        private void SetToolTip()
        {
            // The no-connection text is attached to the status icon only while offline; otherwise
            // the tooltip is cleared so no text pops up over a live status.
            if (offline)
            {
                // Show ToolTip with text
                m_toolTip.SetToolTip(m_statusIcon, m_toolTipText);
            }
            else
            {
                m_toolTip.SetToolTip(m_statusIcon, "");
            }
        }

        //Show or hide the SIL image and label based on the device SIL status
        private Boolean IsSILControlsVisible(SILStatus status)
        {
            Boolean SILControlsVisible = false;

            // Visible only for a non-null status that reports SIL capability and a mode other than
            // UnSupported.
            if ((status != null) &&
                (status.HasSILCapability) &&
                (status.DeviceSilMode != SILStatus.SILMode.UnSupported))
            {
                SILControlsVisible = true;
            }
            return SILControlsVisible;
        }

        //Get the SIL mode image from the resource file
        private Image GetSILModeImage(SILStatus status)
        {
            try
            {
                // The guard requires the array to have at least as many entries as the enum has
                // names; any exception, such as an out-of-range index or an unreadable image file,
                // falls through to null.
                if ((status != null) &&
                    (Enum.GetNames(typeof(SILStatus.SILMode)).Length <= SILImages.Length))
                {
                    string imageFileName = SILImages[(int)status.DeviceSilMode];
                    if (!string.IsNullOrEmpty(imageFileName))
                    {
                        string imagePath = System.IO.Path.Combine(m_appPath, imageFileName);
                        return Image.FromFile(imagePath);
                    }
                }
            }
            catch (Exception)
            {
                //Do nothing
            }
            return null;
        }

        //Retrieve the SIL label 'SIL Safe Operation' or 'SIL Safe Configuration' based on the device SIL status
        private string GetSILModeText(SILStatus status)
        {
            try
            {
                // Same length guard as the image lookup; on null status or any exception the label
                // text becomes empty.
                if ((status != null) &&
                    (Enum.GetNames(typeof(SILStatus.SILMode)).Length <= SILLabelTextKeys.Length))
                {
                    return (Translator.Translate(m_translator, SILLabelTextKeys[(int)status.DeviceSilMode]));
                }
            }
            catch (Exception)
            {
                //Do nothing
            }
            return string.Empty;
        }

        //Retrieve the SIL label tool tip 'SIL Safe Operation' or 'SIL Safe Configuration'
        private string GetSILModeToolTipText(SILStatus status)
        {
            try
            {
                if ((status != null) && 
                    (Enum.GetNames(typeof(SILStatus.SILMode)).Length <= SILTooltipTextKeys.Length))
                {
                    return (Translator.Translate(m_translator, SILTooltipTextKeys[(int)status.DeviceSilMode]));
                }
            }
            catch (Exception)
            {
                //Do nothing
            }
            return string.Empty;
        }

        //Update the SIL status in the INFO area
        private void UpdateSILStatus()
        {
            // Icon and label share the same visibility rule, so they are always shown or hidden
            // together.
            m_SILIcon.Visible = IsSILControlsVisible(m_SILStatus);
            m_SILIcon.Image = GetSILModeImage(m_SILStatus);

            m_SILLabel.Visible = IsSILControlsVisible(m_SILStatus);
            m_SILLabel.Text = GetSILModeText(m_SILStatus);

            //Tool tip for the device status image & label
            m_SILToolTip.SetToolTip(m_SILIcon, GetSILModeToolTipText(m_SILStatus));
            // Both the icon and the label get the same translated tooltip text for the current SIL
            // mode.
            m_SILToolTip.SetToolTip(m_SILLabel, GetSILModeToolTipText(m_SILStatus));
        }
        protected void ChangeTexts()
        {
            // The language is detected by translating a fixed language-id text reference; an
            // unchanged result means the menu from the previous call is kept.
            string deviceLangId = Translator.Translate(m_translator,
                Constants.TEXTREF_LANGID);
            //Avoid loading the context menu every time the event "StateChanged"
            //is triggered, if there is no language change
            if (m_lastLangId == deviceLangId)
                return;
            else
                m_lastLangId = deviceLangId;

            int i = 0;
            // A fresh menu replaces the old one. Item 0 is a disabled header with Tag -1; each
            // measurement value then gets Tag 0, 1, 2... in the order of csm.MeasurementValues, so
            // with three values the tags are -1, 0, 1, 2, and a tag is the index written back to
            // csm.MeasurementValue.
            m_selectContextMenu = new ContextMenu();
            List<IFunctionArgument> measurementValueArgs = csm.MeasurementValues;
            MenuItem mi = m_selectContextMenu.MenuItems.Add(
                Translator.Translate(m_translator, Constants.TEXTREF_IDENT_MEASUREMENT));
            mi.Tag = -1;
            mi.Enabled = false;
            foreach (IFunctionArgument meas in measurementValueArgs)
            {
                mi = m_selectContextMenu.MenuItems.Add(meas.Name);
                mi.Tag = i++;
                mi.Click += new EventHandler(this.contextItem_Click);
            }
        }

        protected override void StateChanged(InformationSet a_statusInfo,
            StatusState a_statusState, MeasurementValueInfo a_measValueInfo, bool a_blockCyclicUpdate, SILStatus silStatus)
        {
            // Event calls from other threads are marshalled synchronously to the UI thread and
            // re-enter this method there.
            if (this.InvokeRequired)
            {
                this.Invoke(new StateChangedEventHandler(StateChanged),
                  new object[] { a_statusInfo, a_statusState, a_measValueInfo, a_blockCyclicUpdate, silStatus});
            }
            else
            {
                // Save last values
                m_lastStatusInfo = a_statusInfo;
                // The arguments are cached before any UI work so SetLanguage can replay the last
                // state later.
                m_lastStatusState = a_statusState;
                m_lastMeasValueInfo = a_measValueInfo;
                m_lastBlockCyclicUpdate = a_blockCyclicUpdate;
                m_SILStatus = silStatus;

                // After caching, stops if the child controls do not exist yet.
                if (m_stateLabel == null) return;

                // Changed texts if language changed
                ChangeTexts();

                // ChangeTexts runs first so the menu matches the current language before the
                // display is refreshed.
                UpdateStatusInfo(a_statusInfo, a_statusState, a_measValueInfo, a_blockCyclicUpdate);
            }
        }

        private void UpdateStatusInfo(InformationSet a_statusInfo,
            StatusState a_statusState, MeasurementValueInfo a_measValueInfo, bool a_blockCyclicUpdate)
        {
            // Set text and icon according to the state machines states
            if (a_blockCyclicUpdate)
            {
                // While cyclic reads are blocked, the control shows the block text and inactive
                // icon and counts as offline, but showStatus keeps its previous value.
                m_stateLabel.ForeColor = standardForeColor;
                m_stateLabel.Text = Translator.Translate(m_translator,
                    Constants.TEXTREF_IDENT_BLOCKUPDATE);
                m_measurementValueLabel.Text = "";
                m_statusIcon.Image = Image.FromFile(System.IO.Path.Combine(
																m_appPath, "Resources/NE107_Inactive.png" ));
                offline = true;
            }
            else
            {
                offline = false;
                switch (a_statusState)
                {
                    case StatusState.OFFLINE:
                        // Flag bit 4u of the base Flags chooses between the inactive text with an
                        // empty value line and the disabled text with a single space.
                        if ((this.Flags & 4u) != 0)
                        {
                            m_stateLabel.Text = Translator.Translate(m_translator,
                                Constants.TEXTREF_IDENT_INACTIVE);
                            m_measurementValueLabel.Text = "";
                        }
                        else
                        {
                            m_stateLabel.Text = Translator.Translate(m_translator,
                                Constants.TEXTREF_IDENT_DISABLED);
                            m_measurementValueLabel.Text = " ";
                        }
                        showStatus = false;
                        offline = true;
                        break;
                    case StatusState.READING:
                        // Only the value line changes, so the state label keeps its previous text;
                        // the non-empty value label also stops the measurement value from
                        // overwriting the reading text below.
                        m_measurementValueLabel.Text = Translator.Translate(m_translator,
                            Constants.TEXTREF_IDENT_STATREADING);
                        break;
                    case StatusState.FAILED:
                        m_stateLabel.Text = Translator.Translate(m_translator,
                            Constants.TEXTREF_IDENT_INACTIVE);
                        m_measurementValueLabel.Text = "";
                        showStatus = false;
                        break;
                    case StatusState.UPDATED:
                        // Both labels are cleared so the OK text and the measurement value can be
                        // filled in further down.
                        m_stateLabel.Text = "";
                        m_measurementValueLabel.Text = "";
                        showStatus = true;
                        break;

                    default:
                        m_stateLabel.Text = "";
                        m_measurementValueLabel.Text = "";
                        break;
                }
            }

            if (offline)
            {
                // Cursors show whether clicking the icon or border will open the diagnosis window.
                m_borderPictureBox.Cursor = Cursors.No;
                m_statusIcon.Cursor = Cursors.No;
            }
            else
            {
                m_borderPictureBox.Cursor = Cursors.Hand;
                m_statusIcon.Cursor = Cursors.Hand;

            }

            // Update the SIL status UI
            UpdateSILStatus();
            
            // Show the tool-tip based on offline flag.
            this.SetToolTip();

            // No need to go over the rest of this member function if cyclic reads are blocked
            if (a_blockCyclicUpdate)
                return;

            // Only the first raised event group is evaluated; its highest-priority category
            // decides the icon and texts.
            ArrayList raisedGroups = a_statusInfo.GetRaisedGroups();
            if (raisedGroups.Count > 0)
            {
                EventGroup eventGroup = (EventGroup)raisedGroups[0];
                Category category = a_statusInfo.GetHighestPriorityCategory(eventGroup.ID);
                // A non-OK category sets the icon from the category's symbol file under the
                // application path and fills the category and detail labels; for the OK category
                // the icon is set later in the showStatus branch.
                if (category.ID != (ulong)FieldInstrumentCategories.PT_CATEGORY_OK)
                {
                    deviceOK = false;
                    m_statusIcon.Image = Image.FromFile(System.IO.Path.Combine(
                                                              m_appPath, category.symbolName));
                    m_categoryLabel.Text = Translator.Translate(m_translator,
                                                                category.labelRef);
                    m_detailsLabel.Text = Translator.Translate(m_translator,
                                                               eventGroup.labelRef);
                }
                else
                {
                    deviceOK = true;
                }

                if (a_statusState == StatusState.UPDATED)
                {
                    a_statusInfo.GetRaisedEventCount();
                    m_stateLabel.ForeColor = standardForeColor;
                }
            }
            else
            {
                // With no raised group and a state other than UPDATED, deviceOK keeps its value
                // from the previous update.
                if (a_statusState == StatusState.UPDATED)
                {
                    deviceOK = true;
                }
            }

            // A value is shown only when one was supplied and either the device is OK or the
            // status info reports values as meaningful for the first group's highest-priority
            // category.
            bool mvMeaningful = false;
            if (a_measValueInfo != null)
            {
                if (deviceOK == true)
                {
                    mvMeaningful = true;
                }
                else if (raisedGroups.Count > 0)
                {
                    EventGroup eventGroup = (EventGroup)raisedGroups[0];
                    Category category = a_statusInfo.GetHighestPriorityCategory(eventGroup.ID);
                    mvMeaningful = a_statusInfo.MeasurementValueMeaningful(category.ID);
                }
            }

            // The value is written only when the label is empty, which after this update means
            // UPDATED cleared it; for name "P", value "1.2" and unit "bar" the label reads "P: 1.2
            // bar".
            if (showStatus && mvMeaningful && (m_measurementValueLabel.Text == ""))
            {
                m_measurementValueLabel.Text = a_measValueInfo.name + ": "
                                                + a_measValueInfo.val + " "
                                                + a_measValueInfo.unit;
            }

            if (showStatus)
            {
                // The OK display shows the OK icon and text and hides the category and detail
                // labels; the other branch keeps the category icon and labels set above.
                if (deviceOK)
                {
                    m_statusIcon.Image = Image.FromFile(System.IO.Path.Combine(
                                                                m_appPath, "Resources/NE107_OK.bmp"));
                    m_statusIcon.Visible = true;
                    m_borderPictureBox.Visible = true;
                    m_stateLabel.Text = Translator.Translate(m_translator , Constants.TEXTREF_IDENT_DEVICEOK);
                    m_stateLabel.Visible = true;
                    m_categoryLabel.Visible = false;
                    m_detailsLabel.Visible = false;
                    m_selectPictureBox.Visible = true;
                }
                else
                {
                    m_statusIcon.Visible = true;
                    m_borderPictureBox.Visible = true;
                    m_stateLabel.Visible = false;
                    m_categoryLabel.Visible = true;
                    m_detailsLabel.Visible = true;
                    m_selectPictureBox.Visible = true;
                }
            }//if (showStatus)
            else
            {
                // Without showStatus, FAILED and OFFLINE switch to the inactive icon while other
                // states keep the current icon; only the state label is shown.
                if (a_statusState == StatusState.FAILED)
                {
                    m_statusIcon.Image = Image.FromFile(System.IO.Path.Combine(
                                                                m_appPath, "Resources/NE107_Inactive.png"));

                }
                if (a_statusState == StatusState.OFFLINE)
                {
                    m_statusIcon.Image = Image.FromFile(System.IO.Path.Combine(
                                                                m_appPath, "Resources/NE107_Inactive.png"));
                }
                m_borderPictureBox.Visible = true;
                m_categoryLabel.Visible = false;
                m_detailsLabel.Visible = false;
                m_stateLabel.Visible = true;
                m_selectPictureBox.Visible = true;
            }
        }
        /// <summary>
        /// Translation is rerun before the cached state is replayed so all texts use the new
        /// language; the dropdown menu itself is rebuilt on the next StateChanged.
        /// </summary>
        public override void SetLanguage(string a_strLanguage)
        {
            base.SetLanguage(a_strLanguage);
            m_translator.RunTranslation(a_strLanguage);
            UpdateStatusInfo(m_lastStatusInfo, m_lastStatusState, m_lastMeasValueInfo,
                m_lastBlockCyclicUpdate);
            // The tooltip text is fetched after the replay, which already applied the old text, so
            // SetToolTip is called again; fresh data is requested only when the status display is
            // active.
            m_toolTipText = m_translator.GetEntry("MsgNoConnection");
            SetToolTip();
            if (showStatus)
            {
                ForceUpdateData(true);
            }
        }

        private void m_statusIcon_Click(object sender, EventArgs e)
        {
            // Opens the diagnosis function window through the ids in csm, but only while not
            // offline.
            if (!offline)
            {
                RaiseOpenDtmFunctionWindowEvent(csm.DiagnosisFunctionId.ToString(),
                                                csm.DiagnosisNodeId.ToString());
            }

        }

        private void m_borderPictureBox_Click(object sender, EventArgs e)
        {
            if (!offline)
            {
                // Same behavior as the status icon click, so the whole bordered icon area acts as
                // one target.
                RaiseOpenDtmFunctionWindowEvent(csm.DiagnosisFunctionId.ToString(),
                                                csm.DiagnosisNodeId.ToString());
            }

        }

        private void m_selectPictureBox_Click(object sender, EventArgs e)
        {
            if (m_selectContextMenu != null)
            {
                // Starts at 1 to skip the header; the item whose Tag equals csm.MeasurementValue
                // is checked, and all items are disabled while offline. The menu opens just below
                // the dropdown icon.
                for (int i = 1; i < m_selectContextMenu.MenuItems.Count; ++i)
                {
                    m_selectContextMenu.MenuItems[i].Checked = ((int)m_selectContextMenu.MenuItems[i].Tag == csm.MeasurementValue);
                    m_selectContextMenu.MenuItems[i].Enabled = !offline;
                }
                m_selectContextMenu.Show(this, new Point(m_selectPictureBox.Left, m_selectPictureBox.Bottom));
            }

        }

        private void contextItem_Click(object sender, EventArgs e)
        {
            MenuItem item = sender as MenuItem;
            if (item != null)
            {
                // The item's Tag is the measurement index; storing it in csm and rereading makes
                // the next update show the chosen value.
                csm.MeasurementValue = (int)item.Tag;
                Reread();
            }
        }		
		#endregion
		
		#region component
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here; the tooltips and loaded images are not
            // part of it.
            if(disposing)
                if(components != null)
                    components.Dispose();
            
            base.Dispose(disposing);
        }
		
        private System.Windows.Forms.PictureBox m_SILIcon;
        private System.Windows.Forms.Label m_SILLabel;
        private System.Windows.Forms.PictureBox m_selectPictureBox;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Lays out the children: the 30x30 status icon sits inside the 36x36 border picture box at
        /// (2,2), the dropdown icon and SIL icon are stacked below it, and the category, detail and
        /// state labels start hidden until the first status update.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_measurementValueLabel = new System.Windows.Forms.Label();
            this.m_categoryLabel = new System.Windows.Forms.Label();
            this.m_detailsLabel = new System.Windows.Forms.Label();
            this.m_stateLabel = new System.Windows.Forms.Label();
            this.m_statusIcon = new System.Windows.Forms.PictureBox();
            this.m_borderPictureBox = new System.Windows.Forms.PictureBox();
            this.m_selectPictureBox = new System.Windows.Forms.PictureBox();
            this.m_SILIcon = new System.Windows.Forms.PictureBox();
            this.m_SILLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.m_statusIcon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_borderPictureBox)).BeginInit();
            this.m_borderPictureBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_selectPictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_SILIcon)).BeginInit();
            this.SuspendLayout();
            // 
            // m_measurementValueLabel
            // 
            this.m_measurementValueLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_measurementValueLabel.AutoEllipsis = true;
            this.m_measurementValueLabel.Location = new System.Drawing.Point(52, 54);
            this.m_measurementValueLabel.Name = "m_measurementValueLabel";
            this.m_measurementValueLabel.Size = new System.Drawing.Size(222, 19);
            this.m_measurementValueLabel.TabIndex = 0;
            this.m_measurementValueLabel.Text = "Measurement value label";
            // 
            // m_categoryLabel
            // 
            this.m_categoryLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_categoryLabel.AutoSize = true;
            this.m_categoryLabel.Location = new System.Drawing.Point(52, 14);
            this.m_categoryLabel.Name = "m_categoryLabel";
            this.m_categoryLabel.Size = new System.Drawing.Size(49, 13);
            this.m_categoryLabel.TabIndex = 2;
            this.m_categoryLabel.Text = "Category";
            this.m_categoryLabel.Visible = false;
            // 
            // m_detailsLabel
            // 
            this.m_detailsLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_detailsLabel.Location = new System.Drawing.Point(52, 34);
            this.m_detailsLabel.Name = "m_detailsLabel";
            this.m_detailsLabel.Size = new System.Drawing.Size(229, 16);
            this.m_detailsLabel.TabIndex = 3;
            this.m_detailsLabel.Text = "Event Group Details";
            this.m_detailsLabel.Visible = false;
            // 
            // m_stateLabel
            // 
            this.m_stateLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_stateLabel.Location = new System.Drawing.Point(52, 22);
            this.m_stateLabel.Name = "m_stateLabel";
            this.m_stateLabel.Size = new System.Drawing.Size(229, 20);
            this.m_stateLabel.TabIndex = 4;
            this.m_stateLabel.Text = "Device OK";
            this.m_stateLabel.Visible = false;
            // 
            // m_statusIcon
            // 
            this.m_statusIcon.Cursor = System.Windows.Forms.Cursors.Hand;
            this.m_statusIcon.Location = new System.Drawing.Point(2, 2);
            this.m_statusIcon.Name = "m_statusIcon";
            this.m_statusIcon.Size = new System.Drawing.Size(30, 30);
            this.m_statusIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.m_statusIcon.TabIndex = 7;
            this.m_statusIcon.TabStop = false;
            this.m_statusIcon.Click += new System.EventHandler(this.m_statusIcon_Click);
            // 
            // m_borderPictureBox
            // 
            this.m_borderPictureBox.Controls.Add(this.m_statusIcon);
            this.m_borderPictureBox.Cursor = System.Windows.Forms.Cursors.Hand;
            this.m_borderPictureBox.Location = new System.Drawing.Point(6, 13);
            this.m_borderPictureBox.Name = "m_borderPictureBox";
            this.m_borderPictureBox.Size = new System.Drawing.Size(36, 36);
            this.m_borderPictureBox.TabIndex = 8;
            this.m_borderPictureBox.TabStop = false;
            this.m_borderPictureBox.Click += new System.EventHandler(this.m_borderPictureBox_Click);
            // 
            // m_selectPictureBox
            // 
            this.m_selectPictureBox.Cursor = System.Windows.Forms.Cursors.Hand;
            this.m_selectPictureBox.Location = new System.Drawing.Point(6, 55);
            this.m_selectPictureBox.Name = "m_selectPictureBox";
            this.m_selectPictureBox.Size = new System.Drawing.Size(36, 14);
            this.m_selectPictureBox.TabIndex = 10;
            this.m_selectPictureBox.TabStop = false;
            this.m_selectPictureBox.Click += new System.EventHandler(this.m_selectPictureBox_Click);
            // 
            // m_SILIcon
            // 
            this.m_SILIcon.Location = new System.Drawing.Point(6, 73);
            this.m_SILIcon.Name = "m_SILIcon";
            this.m_SILIcon.Size = new System.Drawing.Size(36, 18);
            this.m_SILIcon.TabIndex = 11;
            this.m_SILIcon.TabStop = false;
            // 
            // m_SILLabel
            // 
            this.m_SILLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_SILLabel.Location = new System.Drawing.Point(52, 74);
            this.m_SILLabel.Name = "m_SILLabel";
            this.m_SILLabel.Size = new System.Drawing.Size(222, 19);
            this.m_SILLabel.TabIndex = 12;
            this.m_SILLabel.Text = "SIL Label";
            // 
            // NE107IdentAreaControl
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Controls.Add(this.m_SILLabel);
            this.Controls.Add(this.m_SILIcon);
            this.Controls.Add(this.m_selectPictureBox);
            this.Controls.Add(this.m_stateLabel);
            this.Controls.Add(this.m_measurementValueLabel);
            this.Controls.Add(this.m_categoryLabel);
            this.Controls.Add(this.m_detailsLabel);
            this.Controls.Add(this.m_borderPictureBox);
            this.Name = "NE107IdentAreaControl";
            this.Size = new System.Drawing.Size(277, 94);
            ((System.ComponentModel.ISupportInitialize)(this.m_statusIcon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_borderPictureBox)).EndInit();
            this.m_borderPictureBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_selectPictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_SILIcon)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }		
		#endregion		
    }//class
}//namespace
