/*
 * Adapts the masked edit control to the owner interface that the embedded mask editor queries for
 * its settings. Nearly every override reads one property of the control and hands it back,
 * ignoring the owner context. A few apply extra rules: design mode forces literals and prompts to
 * show and the editor to draw as active, appearance is resolved per editor area, and null text is
 * reported only when the control would serialize it. The constructor rejects a null control, so
 * every method can dereference it.
 */
#region Using directives

using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

#endregion

namespace Infragistics.Win.UltraWinMaskedEdit
{
    #region MaskedEditEmbeddableEditorOwner Class

    /// <summary>
    /// Supplies the embedded mask editor with the settings of the masked edit control.
    /// </summary>
    internal class MaskedEditEmbeddableEditorOwner : EditorButtonControlBase.EditorButtonOwnerInfo
    {
        /// <summary>
        /// Assigned only in the constructor and never null afterwards.
        /// </summary>
        private UltraMaskedEdit maskedEditControl = null;

        internal MaskedEditEmbeddableEditorOwner(UltraMaskedEdit maskedEditControl)
            : base(maskedEditControl)
        {
            // A null control raises a NullReferenceException whose message comes from the
            // localized string table.
            if (null == maskedEditControl)
                throw new NullReferenceException(SR.GetString("LE_V2_Exception_40"));

            this.maskedEditControl = maskedEditControl;
        }

        internal UltraMaskedEdit MaskedEdit
        {
            get { return this.maskedEditControl; }
        }

        public override Type GetDataType(object ownerContext)
        {
            return this.MaskedEdit.GetDataType();
        }

        public override void GetFormatInfo(object ownerContext, out string format, out IFormatProvider provider)
        {
            format = null;
            // No format string is supplied, only the control's culture as the format provider.
            provider = this.MaskedEdit.CultureInfo;
        }

        public override object GetValue(object ownerContext)
        {
            return this.MaskedEdit.GetOriginalValue();
        }

        public override bool IsNullable(object ownerContext)
        {
            return this.MaskedEdit.Nullable;
        }

        public override bool ResolveAppearance(object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea)
        {
            // The Default and Text areas both take the control's full resolved appearance and
            // report it as handled.
            if (area == EmbeddableEditorArea.Default || EmbeddableEditorArea.Text == area)
            {
                this.MaskedEdit.ResolveAppearance(ref appearance, ref requestedProps);
                return true;
            }

            // The literal and prompt areas merge only an appearance object the control already
            // has. When none exists, the method still returns true and leaves the incoming data
            // unchanged.
            if (EmbeddableEditorArea.MaskLiterals == area)
            {
                if (this.MaskedEdit.HasMaskLiteralsAppearance)
                    this.MaskedEdit.MaskLiteralsAppearance.MergeData(ref appearance, ref requestedProps);

                return true;
            }

            if (EmbeddableEditorArea.MaskPromptCharacters == area)
            {
                if (this.MaskedEdit.HasPromptCharacterAppearance)
                    this.MaskedEdit.PromptCharacterAppearance.MergeData(ref appearance, ref requestedProps);

                return true;
            }

            // Any other area returns false, meaning this owner supplied nothing for it.
            return false;
        }

        /// <summary>
        /// No focus rectangle is requested, and the key mapping check below claims no key.
        /// </summary>
        public override bool ShouldDrawFocus(object ownerContext)
        {
            return false;
        }

        public override bool IsKeyMapped(Keys keyData, EmbeddableUIElementBase element)
        {
            return false;
        }

        /// <summary>
        /// Entering and leaving the editor need no handling here.
        /// </summary>
        public override void OnEnterEditor(EmbeddableEditorBase editor)
        {
        }

        public override void OnLeaveEditor(EmbeddableEditorBase editor)
        {
        }

        public override Color GetImageTransparentColor(object ownerContext)
        {
            return this.MaskedEdit.ImageTransparentColor;
        }

        public override bool GetMaskInfo(object ownerContext, out string mask, out MaskMode dataMode, out MaskMode displayMode, out MaskMode clipMode)
        {
            mask = this.MaskedEdit.ResolvedInputMask;
            dataMode = this.MaskedEdit.DataMode;
            displayMode = this.MaskedEdit.DisplayMode;

            // At design time the literals and prompt characters are always shown.
            if (displayMode != MaskMode.IncludeBoth && this.DesignMode)
                displayMode = MaskMode.IncludeBoth;

            clipMode = this.MaskedEdit.ClipMode;
            return true;
        }

        public override bool GetNullText(object ownerContext, out string nullText)
        {
            // Null text is reported only when the control says it should be serialized. Otherwise
            // an empty string is returned along with false.
            if (this.MaskedEdit.ShouldSerializeNullText())
            {
                nullText = this.MaskedEdit.NullText;
                return true;
            }

            nullText = string.Empty;
            return false;
        }

        public override bool GetPadChar(object ownerContext, out char padChar)
        {
            padChar = this.MaskedEdit.PadChar;
            return true;
        }

        public override bool GetPromptChar(object ownerContext, out char promptChar)
        {
            promptChar = this.MaskedEdit.PromptChar;
            return true;
        }

        public override bool IsReadOnly(object ownerContext)
        {
            return this.MaskedEdit.ReadOnly;
        }

        public override EmbeddableElementDisplayStyle GetDisplayStyle(object ownerContext)
        {
            return this.MaskedEdit.DisplayStyle;
        }

        public override bool GetBorderStyle(object ownerContext, out UIElementBorderStyle borderStyle)
        {
            borderStyle = this.MaskedEdit.BorderStyleResolved;
            return true;
        }

        /// <summary>
        /// Hot tracking is enabled for every context.
        /// </summary>
        public override bool IsHotTrackingEnabled(object ownerContext)
        {
            return true;
        }

        /// <summary>
        /// Only the control itself as context can draw active. Any other context gets False, and
        /// design mode always gets True. At run time an unfocused control gets Default, while a
        /// focused one gets True.
        /// </summary>
        public override DefaultableBoolean DrawAsActive(object ownerContext)
        {
            if (ownerContext != this.MaskedEdit)
                return DefaultableBoolean.False;

            if (this.DesignMode)
                return DefaultableBoolean.True;

            if (!this.MaskedEdit.Focused)
                return DefaultableBoolean.Default;

            return DefaultableBoolean.True;
        }

        public override bool GetButtonStyle(object ownerContext, out UIElementButtonStyle buttonStyle)
        {
            buttonStyle = this.MaskedEdit.SpinButtonStyle;
            return true;
        }

        public override object GetMinValue(object ownerContext)
        {
            return this.MaskedEdit.MinValue;
        }

        public override object GetMaxValue(object ownerContext)
        {
            return this.MaskedEdit.MaxValue;
        }
    }
    #endregion // MaskedEditEmbeddableEditorOwner Class
}
