/*
 * Builds a pen input panel command button whose caption, image and action come from a
 * CommandButtonDescriptor kept in PrimaryContext. Each constructor hands its arguments to one of
 * the Initialize overloads, and any alignment or font size it leaves out falls back to the static
 * defaults. Before every draw, OnBeforeDraw copies the shifted or unshifted caption into Text and,
 * for toggle buttons, sets CheckState from the owning panel's modifier key state. A click is
 * passed to the panel's ProcessButtonClick; a toggle button in a StateButtonGroup first has the
 * group sync through SyncButtons and CanClickButton. Enabled and InitAppearance layer editor state
 * and default alignment and font onto what the base resolves.
 */
using Microsoft.Win32;
using System;
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.Ink
{
    #region CommandButtonUIElement

    /// <summary>
    /// UIElement class for the command buttons in the system menu, such as Full/Compact, Tools, Button/Gesture Selection, etc.
    /// </summary>
    internal class CommandButtonUIElement : ImageAndTextButtonUIElement
    {
        #region Private Vars

        /// <summary>
        /// These defaults are used by the field initializers and by the constructors that take no
        /// alignment or font size argument.
        /// </summary>
        private static readonly HAlign DEFAULT_TEXTHALIGN = HAlign.Center;
        private static readonly VAlign DEFAULT_TEXTVALIGN = VAlign.Middle;
        private static readonly CommandButtonFontSize DEFAULT_FONTSIZE = CommandButtonFontSize.Small;

        /// <summary>
        /// Created on the first read of AccessibilityInstance and then reused for the life of the
        /// element.
        /// </summary>
        private AccessibleObject accessibleObject = null;
        private HAlign textHAlign = DEFAULT_TEXTHALIGN;
        private VAlign textVAlign = DEFAULT_TEXTVALIGN;
        /// <summary>
        /// Read only by InitAppearance: Small gives 8 points, and any other value gives 10.
        /// </summary>
        private CommandButtonFontSize fontSize = DEFAULT_FONTSIZE;
        /// <summary>
        /// Change this only through the StateButtonGroup property, so the group's Buttons list
        /// stays matched to this field.
        /// </summary>
        private StateButtonGroup stateButtonGroup = null;

        #endregion // Private Vars

        #region CommandButtonUIElement

        /// <summary>
        /// Image and text button: the image is always scaled and text placement is used.
        /// </summary>
        internal CommandButtonUIElement(UIElement parentElement,
                                        CommandButtonFontSize fontSize,
                                        HAlign textHAlign,
                                        VAlign textVAlign,
                                        System.Drawing.Image image,
                                        UIElementButtonType buttonType,
                                        CommandButtonDescriptor commandButtonDescriptor)
            : base(parentElement, buttonType)
        {
            this.Initialize(fontSize, textHAlign, textVAlign, image, commandButtonDescriptor);
        }

        /// <summary>
        /// Text only button: the Initialize overload it calls sets Image to null.
        /// </summary>
        internal CommandButtonUIElement(UIElement parentElement,
                                        CommandButtonFontSize fontSize,
                                        HAlign textHAlign,
                                        VAlign textVAlign,
                                        UIElementButtonType buttonType,
                                        CommandButtonDescriptor commandButtonDescriptor)
            : base(parentElement, buttonType)
        {
            this.Initialize(fontSize, textHAlign, textVAlign, commandButtonDescriptor);
        }

        /// <summary>
        /// Text only button with the default font size and centered, middle aligned text.
        /// </summary>
        internal CommandButtonUIElement(UIElement parentElement,
                                        UIElementButtonType buttonType,
                                        CommandButtonDescriptor commandButtonDescriptor)
            : base(parentElement, buttonType)
        {
            this.Initialize(DEFAULT_FONTSIZE,
                            DEFAULT_TEXTHALIGN,
                            DEFAULT_TEXTVALIGN,
                            commandButtonDescriptor);
        }

        /// <summary>
        /// Text only button with a chosen font size but the default centered, middle alignment.
        /// </summary>
        internal CommandButtonUIElement(UIElement parentElement,
                                        CommandButtonFontSize fontSize,
                                        UIElementButtonType buttonType,
                                        CommandButtonDescriptor commandButtonDescriptor)
            : base(parentElement, buttonType)
        {
            this.Initialize(fontSize,
                            DEFAULT_TEXTHALIGN,
                            DEFAULT_TEXTVALIGN,
                            commandButtonDescriptor);
        }


        /// <summary>
        /// Image only button: the Initialize overload it calls leaves fontSize, textHAlign and
        /// textVAlign at their default values.
        /// </summary>
        internal CommandButtonUIElement(UIElement parentElement,
                                        System.Drawing.Image image,
                                        UIElementButtonType buttonType,
                                        CommandButtonDescriptor commandButtonDescriptor)
            : base(parentElement, buttonType)
        {
            this.Initialize(image, commandButtonDescriptor);
        }

        #endregion // CommandButtonUIElement

        #region ButtonClick

        /// <summary>
        /// Called by AppStyling whenever the button has been clicked.
        /// </summary>
        /// <returns>Whether the button was clicked.</returns>
        protected override bool ButtonClick()
        {
            // Toggle buttons tell the panel the resulting CheckState, while other button types
            // send only the descriptor.
            if (this.ButtonType == UIElementButtonType.Toggle)
            {
                if (this.StateButtonGroup != null)
                {
                    // The group is synced before the panel is notified, so the group has already
                    // processed this button when ProcessButtonClick runs.
                    this.StateButtonGroup.SyncButtons(this);
                }

                this.UltraPenInputPanel.ProcessButtonClick(this.CommandButtonDescriptor, this.CheckState);
            }
            else
            {
                // Post the event off to the UltraPenInputPanel so it can execute the command that this button represents.
                this.UltraPenInputPanel.ProcessButtonClick(this.CommandButtonDescriptor);
            }

            // Always return true in this method, beause we always handle the command.
            return true;
        }

        #endregion // ButtonClick

        #region CanClickButton

        /// <summary>
        /// Applies only to toggle buttons; every other type uses the base rule.
        /// </summary>
        protected override bool CanClickButton
        {
            get
            {
                if (this.ButtonType == UIElementButtonType.Toggle)
                {
                    // A toggle button with no group can always be clicked. While the group reports
                    // ButtonSyncInProgress, clicks are allowed as well; otherwise the group's
                    // CanClickButton decides for this button.
                    return (this.StateButtonGroup == null
                                || this.StateButtonGroup.ButtonSyncInProgress
                                || this.StateButtonGroup.CanClickButton(this)) ? true : false;
                }

                return base.CanClickButton;
            }
        }

        #endregion // CanClickButton

        #region Enabled - The command might define that it is only enabled when a certain condition is met.

        /// <summary>
        /// Even if visible is true, the element can be disabled to make it "grayed out".
        /// </summary>
        /// <remarks>Infragistics.Win.UIElement.Enabled</remarks>
        public override bool Enabled
        {
            get
            {
                // Requires PrimaryContext to hold a CommandButtonDescriptor, because Action is
                // read with no null check. Editing actions are enabled only when both the editor
                // state and base.Enabled allow it. For example, Cut with SelLength 0 returns false
                // even when base.Enabled is true.
                switch (this.CommandButtonDescriptor.Action)
                {
                    case CommandButtonAction.Undo:
                        {
                            return this.TextEditorBase.CanUndo && base.Enabled ? true : false;
                        }

                    case CommandButtonAction.Redo:
                        {
                            return this.TextEditorBase.CanRedo && base.Enabled ? true : false;
                        }

                    case CommandButtonAction.Cut:
                        {
                            // Cut and Copy use the same test: the selection must hold at least one
                            // character.
                            return this.TextEditorBase.SelLength > 0 && base.Enabled ? true : false;
                        }

                    case CommandButtonAction.Copy:
                        {
                            return this.TextEditorBase.SelLength > 0 && base.Enabled ? true : false;
                        }

                    case CommandButtonAction.Paste:
                        {
                            return this.TextEditorBase.CanPaste && base.Enabled ? true : false;
                        }

                    case CommandButtonAction.Send:
                        {
                            // Send depends on the panel, not the editor: it is disabled whenever
                            // ink recognition is unavailable.
                            return this.UltraPenInputPanel.IsInkRecognitionAvailable && base.Enabled ? true : false;
                        }

                    default:
                        {
                            // All other actions use only the base enabled state.
                            return base.Enabled;
                        }
                }
            }
        }

        #endregion // Enabled

        #region InitAppearance

        /// <summary>
        /// Initializes the appearance object for this UIElement.
        /// </summary>
        /// <param name="appearance">Appearance representing attributes to be drawn.</param>
        /// <param name="requestedProps">Flags indicating which appearance properties are required.</param>
        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // Each block here runs only when the property is requested and has not already been
            // set by a higher priority appearance. It then clears the flag, so base.InitAppearance
            // treats that property as resolved.
            if (((requestedProps & AppearancePropFlags.TextHAlign) != 0) && !appearance.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
            {
                // The alignment comes from the constructor argument, or from DEFAULT_TEXTHALIGN
                // for the constructors that do not take one.
                appearance.TextHAlign = this.textHAlign;
                requestedProps = requestedProps & ~AppearancePropFlags.TextHAlign;
            }

            if (((requestedProps & AppearancePropFlags.TextVAlign) != 0) && !appearance.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
            {
                appearance.TextVAlign = this.textVAlign;
                requestedProps = requestedProps & ~AppearancePropFlags.TextVAlign;
            }

            if (((requestedProps & AppearancePropFlags.FontName) != 0) && !appearance.HasPropertyBeenSet(AppearancePropFlags.FontName))
            {
                // Set the font name regardless of which size the command buttons are.
                appearance.FontData.Name = "Microsoft Sans Serif";
                // Note: the default font name in Infragistics.Win.AppearanceData is Arial.
                //       We want to use the Microsof Sans Serif font because it is the only font 
                //       given to us in the PenMetrics struct.
                // Turn off the FontName flag since the font name is set here manually.
                requestedProps = requestedProps & ~AppearancePropFlags.FontName;
            }
            // The size is chosen from fontSize: Small gives 8 points, and every other
            // CommandButtonFontSize value gives 10 points.
            if (((requestedProps & AppearancePropFlags.FontSizeInPoints) != 0) && !appearance.HasPropertyBeenSet(AppearancePropFlags.FontSizeInPoints))
            {
                // Set our font size: 8 points for small buttons, 10 points for large ones.
                // The FontSizeInPoints flag is turned off since the size is set here manually.
                if (this.fontSize == CommandButtonFontSize.Small)
                {
                    appearance.FontData.SizeInPoints = 8;
                }
                else
                {
                    appearance.FontData.SizeInPoints = 10;
                }

                requestedProps = requestedProps & unchecked(~AppearancePropFlags.FontSizeInPoints);
            }
            // Set the ImageHAlign so the image is always centered in the button horizontally.
            if (((requestedProps & AppearancePropFlags.ImageHAlign) != 0) && !appearance.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign))
            {
                appearance.ImageHAlign = Infragistics.Win.HAlign.Center;
                requestedProps = requestedProps & unchecked(~AppearancePropFlags.ImageHAlign);
            }
            // Set the ImageVAlign so the image is always centered in the button vertically.
            if (((requestedProps & AppearancePropFlags.ImageVAlign) != 0) && !appearance.HasPropertyBeenSet(AppearancePropFlags.ImageVAlign))
            {
                appearance.ImageVAlign = Infragistics.Win.VAlign.Middle;
                requestedProps = requestedProps & unchecked(~AppearancePropFlags.ImageVAlign);
            }

            // Let the base do its stuff.
            base.InitAppearance(ref appearance, ref requestedProps);
        }

        #endregion // InitAppearance

        #region OnBeforeDraw

        /// <summary>
        /// Called just before drawing to allow for any dynamic text updates.
        /// </summary>
        protected override void OnBeforeDraw()
        {
            // Text is reassigned on every draw, so the caption follows the panel's shift state
            // without any explicit refresh. Only SimulateKey buttons can show TextShifted, and
            // only while the panel reports the descriptor's key as shifted.
            if (this.CommandButtonDescriptor.Role == CommandButtonRole.SimulateKey)
            {
                if (this.UltraPenInputPanel.IsKeyShifted(this.CommandButtonDescriptor.Key))
                {
                    base.Text = this.CommandButtonDescriptor.TextShifted;
                }
                else
                {
                    base.Text = this.CommandButtonDescriptor.TextUnshifted;
                }
            }
            else
            {
                // Every role other than SimulateKey always shows the unshifted text.
                base.Text = this.CommandButtonDescriptor.TextUnshifted;
            }

            // A toggle button bound to Shift, Control, Alt or CapsLock mirrors the panel's current
            // state for that key, so a change made elsewhere in the panel shows up on the next
            // draw. Any other key leaves CheckState as it is.
            if (this.ButtonType == UIElementButtonType.Toggle)
            {
                switch (this.CommandButtonDescriptor.Key)
                {
                    case Keys.Shift:
                        {
                            this.CheckState = this.UltraPenInputPanel.IsShiftKeyPressed
                                                    ? System.Windows.Forms.CheckState.Checked
                                                    : System.Windows.Forms.CheckState.Unchecked;
                            break;
                        }
                    case Keys.Control:
                        {
                            this.CheckState = this.UltraPenInputPanel.IsCtrlKeyPressed
                                                  ? System.Windows.Forms.CheckState.Checked
                                                  : System.Windows.Forms.CheckState.Unchecked;
                            break;
                        }
                    case Keys.Alt:
                        {
                            this.CheckState = this.UltraPenInputPanel.IsAltKeyPressed
                                                   ? System.Windows.Forms.CheckState.Checked
                                                   : System.Windows.Forms.CheckState.Unchecked;
                            break;
                        }
                    case Keys.CapsLock:
                        {
                            this.CheckState = this.UltraPenInputPanel.IsCapsLockOn
                                                    ? System.Windows.Forms.CheckState.Checked
                                                    : System.Windows.Forms.CheckState.Unchecked;
                            break;
                        }
                }
            }
        }

        #endregion // OnBeforeDraw

        #region WantsMouseHoverNotification

        protected override bool WantsMouseHoverNotification
        {
            // Returns true so the element asks to receive mouse hover notifications.
            get { return true; }
        }

        #endregion // WantsMouseHoverNotification

        #region IsAccessibleElement

        /// <summary>
        /// Returns true. 
        /// </summary>
        public override bool IsAccessibleElement
        {
            get { return true; }
        }
        #endregion // IsAccessibleElement

        #region AccessibilityInstance

        /// <summary>
        /// Gets the accessibility object for the element.
        /// </summary>
        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                // The panel builds the accessibility object on the first read, and the cached
                // instance is returned from then on.
                if (null == this.accessibleObject)
                    this.accessibleObject = this.UltraPenInputPanel.CreateAccessibilityInstance(this);
                return this.accessibleObject;
            }
        }
        #endregion //AccessibilityInstance

        #region CommandButtonDescriptor

        /// <summary>
        /// Returns the CommandButtonDescriptor that was associated with this command button
        /// when this UIElement was initialized.
        /// </summary>
        internal CommandButtonDescriptor CommandButtonDescriptor
        {
            get
            {
                // Returns null if PrimaryContext holds some other type.
                return this.PrimaryContext as CommandButtonDescriptor;
            }
        }
        #endregion // CommandButtonDescriptor

        #region StateButtonGroup

        internal StateButtonGroup StateButtonGroup
        {
            get
            {
                return this.stateButtonGroup;
            }
            set
            {
                // Assigning null removes this button from the current group's Buttons. Assigning a
                // group adds this button to that group's Buttons, and the field is then updated in
                // both cases.
                if (value == null)
                {
                    if (this.stateButtonGroup != null)
                    {
                        this.stateButtonGroup.Buttons.Remove(this);
                    }
                }
                else
                {
                    value.Buttons.Add(this);
                }

                this.stateButtonGroup = value;
            }
        }

        #endregion // StateButtonGroup

        #region TextEditorBase

        internal TextEditorBase TextEditorBase
        {
            get
            {
                // Used by Enabled to query the editor's undo, redo, selection and paste state.
                return this.UltraPenInputPanel.TextEditorBase;
            }
        }

        #endregion // TextEditorBase

        #region UltraPenInputPanel

        /// <summary>
        /// Returns the UltraPenInputPanelBase instance that created this element.
        /// </summary>
        internal UltraPenInputPanelBase UltraPenInputPanel
        {
            get
            {
                // Returns null when the hosting control is not an UltraPenInputPanelBase.
                return this.Control as UltraPenInputPanelBase;
            }
        }
        #endregion // UltraPenInputPanel

        #region Initialize

        /// <summary>
        /// Sets the image, always scaled, together with text placement, so both the image and the
        /// text are laid out. The descriptor and the tooltip source are set last.
        /// </summary>
        public void Initialize(CommandButtonFontSize fontSize,
                               HAlign textHAlign,
                               VAlign textVAlign,
                               System.Drawing.Image image,
                               CommandButtonDescriptor commandButtonDescriptor)
        {
            this.fontSize = fontSize;
            this.textHAlign = textHAlign;
            this.textVAlign = textVAlign;
            base.Image = image;
            base.ScaleImage = ScaleImage.Always;
            base.UseTextPlacement = true;
            this.PrimaryContext = commandButtonDescriptor;
            // The panel is used as the tooltip source for every button it hosts.
            base.ToolTipItem = this.UltraPenInputPanel;
        }

        public void Initialize(CommandButtonFontSize fontSize,
                               HAlign textHAlign,
                               VAlign textVAlign,
                               CommandButtonDescriptor commandButtonDescriptor)
        {
            this.fontSize = fontSize;
            this.textHAlign = textHAlign;
            this.textVAlign = textVAlign;
            base.Image = null;            // this is required because
            base.UseTextPlacement = true; // otherwise the base class will set the image for the text
            this.PrimaryContext = commandButtonDescriptor;
            base.ToolTipItem = this.UltraPenInputPanel;
        }

        /// <summary>
        /// Clears Text and turns off text placement, so only the image is laid out. fontSize and
        /// the alignment fields are not changed here.
        /// </summary>
        public void Initialize(System.Drawing.Image image,
                               CommandButtonDescriptor commandButtonDescriptor)
        {
            base.Text = string.Empty;
            base.Image = image;
            base.ScaleImage = ScaleImage.Always;
            base.UseTextPlacement = false;
            this.PrimaryContext = commandButtonDescriptor;
            base.ToolTipItem = this.UltraPenInputPanel;
        }

        #endregion // Initialize
    }

    #endregion // CommandButtonUIElement
}
