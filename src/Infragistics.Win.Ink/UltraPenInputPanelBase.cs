/*
 * Provides an abstract pen-input text panel. Ink written in a collector strip is recognized after
 * a pause and inserted into a text or mask editor. Gestures drawn on an overlay panel run editing
 * commands. On-screen keys, toolbar buttons and popup symbol and number pads feed the same editor.
 * The collectors, recognizer contexts, editor, timers, pads and icons are built lazily by their
 * getters and released in Dispose. Derived controls supply settings and appearances through the
 * abstract members, and the Resolve methods layer those over built-in defaults. Hosts call
 * Initialize before each edit, and mouse selection runs through ISelectionManager around a pivot
 * character index.
 */
namespace Infragistics.Win.Ink
{
    using Infragistics.Shared;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinMaskedEdit;
    using Microsoft.Ink;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms;

    /// <summary>
    /// The internal constructor means only types in this assembly can derive from this class. The
    /// attribute keeps this abstract base out of the designer toolbox.
    /// </summary>
    [System.ComponentModel.ToolboxItemAttribute(false)]
    public abstract class UltraPenInputPanelBase : UltraControlBase, IUltraControl, IImageListProvider, ISelectionManager, IToolTipItem
    {
        // Fields
        private static readonly int DEFAULT_CONTROLHEIGHT = (160 + 1);
        private static readonly int DEFAULT_CONTROLWIDTH = (400 + 1);
        /// <summary>
        /// Both pad timers use 2000 ms. A pad closes that long after the mouse has left both the
        /// pad and the button that opened it, as arranged by ManageSymbolPadTimer and
        /// ManageNumberPadTimer.
        /// </summary>
        private static readonly int SYMBOL_PAD_TIMER_INTERVAL = 2000;
        private static readonly int NUMBER_PAD_TIMER_INTERVAL = 2000;
        internal static readonly System.Drawing.Point MAINAREA_LOCATION = new System.Drawing.Point(0, 0);
        internal static readonly Size MAINAREA_SIZE = new Size(400, 160);
        /// <summary>
        /// The text area sits at (6,6) and is 391 by 41. The two editor rectangles that follow
        /// share the origin (4,4). The free-form editor is 387 by 35 and the mask editor is 387 by
        /// 17, and TextEditorBase passes each editor the width of its own rectangle when it builds
        /// it.
        /// </summary>
        internal static readonly Point TEXTAREA_LOCATION = new Point((5 + 1), (5 + 1));
        internal static readonly Size TEXTAREA_SIZE = new Size((390 + 1), (40 + 1));
        internal static readonly Point TEXTEDITOR_LOCATION = new Point((3 + 1), (3 + 1));
        internal static readonly Size TEXTEDITOR_SIZE = new Size((386 + 1), (34 + 1));
        internal static readonly Point MASKTEXTEDITOR_LOCATION = new Point((3 + 1), (3 + 1));
        internal static readonly Size MASKTEXTEDITOR_SIZE = new Size((386 + 1), (16 + 1));
        /// <summary>
        /// The ink area is at (6,46) and is 279 by 61. The divider constants draw a vertical line
        /// at x 279 from y 46 to 105, and a horizontal line at y 76 from x 6 to 278.
        /// </summary>
        internal static readonly Point INKAREA_LOCATION = new Point((5 + 1), (45 + 1));
        internal static readonly Size INKAREA_SIZE = new Size((278 + 1), (60 + 1));
        internal static readonly Point INKAREA_VERTDIVIDER_START = new Point((278 + 1), (45 + 1));
        internal static readonly Point INKAREA_VERTDIVIDER_END = new Point((278 + 1), (104 + 1));
        internal static readonly Point INKAREA_HORZDIVIDER_START = new Point((5 + 1), (75 + 1));
        internal static readonly Point INKAREA_HORZDIVIDER_END = new Point((277 + 1), (75 + 1));
        /// <summary>
        /// The collector rectangle, at (0,7) and 282 by 54, is passed to SetWindowInputRectangle,
        /// so pen input outside it is not collected. The midline constants draw a guide at y 22
        /// from x 0 to 281. The separate height value, 23, is what RecognizerContext converts to
        /// ink space for the recognizer guide.
        /// </summary>
        internal static readonly Point INKCOLLECTOR_LOCATION = new Point((-1 + 1), (6 + 1));
        internal static readonly Size INKCOLLECTOR_SIZE = new Size((281 + 1), (53 + 1));
        internal static readonly Point INKCOLLECTOR_TEXTMIDLINE_START = new Point(0, 22);
        internal static readonly Point INKCOLLECTOR_TEXTMIDLINE_END = new Point((280 + 1), 22);
        internal static readonly int INKCOLLECTOR_TEXTMIDLINE_HEIGHT = (22 + 1);
        /// <summary>
        /// Created on the first read of ControlUIElement and disposed in Dispose. The public
        /// UIElement property returns this field as is, so that property is null until
        /// ControlUIElement has been read at least once.
        /// </summary>
        private UltraPenInputPanelUIElement controlUIElement = null;
        internal static readonly Size KEYBOARDAREA_SIZE = new Size((284 + 1), (75 + 1));
        /// <summary>
        /// The keyboard area reuses the ink area's origin (6,46) and measures 285 by 76. It is
        /// initialized from INKAREA_LOCATION, and static initializers run in textual order, so that
        /// field must stay declared above this one. The same holds for every constant built from
        /// another.
        /// </summary>
        internal static readonly Point KEYBOARDAREA_LOCATION = new Point(INKAREA_LOCATION.X, INKAREA_LOCATION.Y);
        internal static readonly Size TOOLBARAREA_SIZE = new Size((114 + 1), (60 + 1));
        /// <summary>
        /// The toolbar area is at (284,46) and is 115 by 61. The mask toolbar area shares that
        /// origin but is 101 wide.
        /// </summary>
        internal static readonly Point TOOLBARAREA_LOCATION = new Point((283 + 1), (45 + 1));
        internal static readonly Size MASKTOOLBARAREA_SIZE = new Size((100 + 1), (60 + 1));
        internal static readonly Point MASKTOOLBARAREA_LOCATION = new Point((283 + 1), (45 + 1));
        /// <summary>
        /// The main button area is 111 by 36 at (280,6). The system button area below it is 96 by
        /// 109 at (295,48).
        /// </summary>
        internal static readonly Size MAINBUTTONAREA_SIZE = new Size((110 + 1), (35 + 1));
        internal static readonly Point MAINBUTTONAREA_LOCATION = new Point((279 + 1), (5 + 1));
        internal static readonly Size SYSTEMBUTTONAREA_SIZE = new Size((95 + 1), (108 + 1));
        internal static readonly Point SYSTEMBUTTONAREA_LOCATION = new Point((294 + 1), (47 + 1));
        /// <summary>
        /// Toolbar buttons are 25 by 25 and system buttons are 49 by 49.
        /// </summary>
        internal static readonly Size TOOLBAR_BUTTON_SIZE = new Size((24 + 1), (24 + 1));
        internal static readonly System.Drawing.Size SYSTEM_BUTTON_SIZE = new System.Drawing.Size((48 + 1), (48 + 1));
        /// <summary>
        /// Ink area buttons: Enter at (228,87) and Space at (174,87), both 51 by 16. Backspace at
        /// (120,87) and Delete at (120,67), both 49 by 16. The two arrow buttons are 15 by 16, at
        /// (149,47) and (164,47).
        /// </summary>
        internal static readonly Size INKAREABUTTON_ENTER_SIZE = new Size((50 + 1), (15 + 1));
        internal static readonly Point INKAREABUTTON_ENTER_LOCATION = new Point((227 + 1), (86 + 1));
        internal static readonly Size INKAREABUTTON_SPACE_SIZE = new Size((50 + 1), (15 + 1));
        internal static readonly Point INKAREABUTTON_SPACE_LOCATION = new Point((173 + 1), (86 + 1));
        internal static readonly Size INKAREABUTTON_BKSP_SIZE = new Size((48 + 1), (15 + 1));
        internal static readonly Point INKAREABUTTON_BKSP_LOCATION = new Point((119 + 1), (86 + 1));
        internal static readonly Size INKAREABUTTON_DEL_SIZE = new Size((48 + 1), (15 + 1));
        internal static readonly Point INKAREABUTTON_DEL_LOCATION = new Point((119 + 1), (66 + 1));
        internal static readonly Size INKAREABUTTON_LEFTARROW_SIZE = new Size((14 + 1), (15 + 1));
        internal static readonly Point INKAREABUTTON_LEFTARROW_LOCATION = new Point((148 + 1), (46 + 1));
        internal static readonly Size INKAREABUTTON_RIGHTARROW_SIZE = new Size((14 + 1), (15 + 1));
        internal static readonly Point INKAREABUTTON_RIGHTARROW_LOCATION = new Point((163 + 1), (46 + 1));
        /// <summary>
        /// The Send button is 36 by 16 at (6,87). Its location and height also feed the Cancel and
        /// Commit positions below, so moving it moves them too.
        /// </summary>
        internal static readonly Size INKAREABUTTON_SEND_SIZE = new Size((35 + 1), (15 + 1));
        internal static readonly Point INKAREABUTTON_SEND_LOCATION = new Point((5 + 1), (86 + 1));
        internal static readonly Size INKAREABUTTON_SYMBOLS_SIZE = new Size((40 + 1), (15 + 1));
        /// <summary>
        /// Symbols is 41 by 16 at (202,27) and Numbers is 36 by 16 at (242,27). ProcessButtonClick
        /// converts these rectangles to screen coordinates and uses them as drop-down exclusion
        /// areas, so each pad opens just below its button.
        /// </summary>
        internal static readonly Point INKAREABUTTON_SYMBOLS_LOCATION = new Point((201 + 1), (26 + 1));
        internal static readonly Size INKAREABUTTON_NUMBERS_SIZE = new Size((35 + 1), (15 + 1));
        internal static readonly Point INKAREABUTTON_NUMBERS_LOCATION = new Point((241 + 1), (26 + 1));
        internal static readonly Size SYSTEMBUTTON_CANCEL_SIZE = new Size((48 + 1), (48 + 1));
        /// <summary>
        /// Worked from the Send button: Cancel is at x 23 with y 87 + 16 + 8 = 111, and Commit is
        /// at x 24 with y 87 + 16 - 3 = 100. Both are 49 by 49.
        /// </summary>
        internal static readonly Point SYSTEMBUTTON_CANCEL_LOCATION = new Point((22 + 1), INKAREABUTTON_SEND_LOCATION.Y + INKAREABUTTON_SEND_SIZE.Height + 8);
        internal static readonly Size SYSTEMBUTTON_COMMIT_SIZE = new Size((48 + 1), (48 + 1));
        internal static readonly Point SYSTEMBUTTON_COMMIT_LOCATION = new Point((23 + 1), INKAREABUTTON_SEND_LOCATION.Y + INKAREABUTTON_SEND_SIZE.Height - 3);
        /// <summary>
        /// Corner radii for the system button area: 50 for the upper corner and 15 for the lower
        /// one.
        /// </summary>
        internal static readonly int SYSTEMBUTTONAREA_UPPER_RADIUS = (49 + 1);
        internal static readonly int SYSTEMBUTTONAREA_LOWER_RADIUS = (14 + 1);
        internal static readonly Point INKMODEBUTTON_LOCATION = new Point(0, 0);
        /// <summary>
        /// Derived from the keyboard area width: 285 - 24 - 4 gives x 257, with y -1. The ink mode
        /// button sits at (0,0).
        /// </summary>
        internal static readonly Point KEYBOARDMODEBUTTON_LOCATION = new Point(KEYBOARDAREA_SIZE.Width - 24 - 4, -1);
        /// <summary>
        /// Outer key sizes grow row by row, from 37 by 17 up to 44 by 20. The inner key face is 14
        /// by 14, the miscellaneous keys are 45 by 20 and the space bar is 126 by 20, with 2 pixels
        /// between keys.
        /// </summary>
        internal static readonly Size KEYBOARDBUTTON_ROW1_OUTER_SIZE = new Size(37, 17);
        internal static readonly Size KEYBOARDBUTTON_ROW2_OUTER_SIZE = new Size(27, 18);
        internal static readonly Size KEYBOARDBUTTON_ROW3_OUTER_SIZE = new Size(35, 19);
        internal static readonly Size KEYBOARDBUTTON_ROW4_OUTER_SIZE = new Size(44, 20);
        internal static readonly Size KEYBOARDBUTTON_INNER_SIZE = new Size(14, 14);
        internal static readonly Size KEYBOARDBUTTON_MISC_SIZE = new Size(45, 20);
        internal static readonly Size KEYBOARDBUTTON_SPACEBAR_SIZE = new Size(126, 20);
        internal static readonly int KEYBOARDBUTTON_INTERBUTTON_SPACING = 2;
        /// <summary>
        /// With the ink mode button at (0,0), the gesture panel is (0 + 400 - 20 - 5) by (0 + 160 -
        /// 5), that is 375 by 155, and it shares that origin. GesturePanelControl applies both
        /// values when it builds the panel.
        /// </summary>
        internal static readonly Size GESTUREPANEL_SIZE = new Size(INKMODEBUTTON_LOCATION.X + (MAINAREA_SIZE.Width - 20 - 5), INKMODEBUTTON_LOCATION.Y + (MAINAREA_SIZE.Height - 5));
        internal static readonly Point GESTUREPANEL_LOCATION = INKMODEBUTTON_LOCATION;
        internal static readonly int CORRECTION_BUTTON_VERTPOS = 8;
        internal static readonly int CORRECTION_BUTTON_HEIGHT = 20;
        /// <summary>
        /// Backing delegates for the internal OnCancelRequested and OnCommitRequested events.
        /// ProcessButtonClick invokes them after a null check, so having no subscribers is allowed.
        /// </summary>
        private System.EventHandler OnCancelRequestedEvent;
        private System.EventHandler OnCommitRequestedEvent;

        /// <summary>
        /// The main collector is bound to this control's window and the gesture collector to the
        /// gesture panel's window. Both start disabled and are created by their property getters.
        /// </summary>
        private Microsoft.Ink.InkCollector inkCollector = null;
        private Microsoft.Ink.InkCollector gestureInkCollector = null;
        private Microsoft.Ink.RecognizerContext recognizerContext = null;
        private Microsoft.Ink.RecognizerContext gestureRecognizerContext = null;
        /// <summary>
        /// These flags make each recognizer context creation a one-time attempt. On a machine
        /// without a recognizer, the installed recognizers are not searched again on every read.
        /// </summary>
        private bool recognizerContextCreationAttempted = false;
        private bool gestureRecognizerContextCreationAttempted = false;
        /// <summary>
        /// Transparent child panel that hosts the gesture collector. GesturePanelControl creates it
        /// hidden.
        /// </summary>
        private System.Windows.Forms.Panel gesturePanelControl = null;
        /// <summary>
        /// Restarted on every stroke and stopped when the pen goes down. Its tick runs
        /// RecognizeText once the pen has rested for TextRecognitionDelay_Protected milliseconds.
        /// </summary>
        private System.Windows.Forms.Timer recoTimer = null;
        private TextEditorBase textEditorBase = null;
        /// <summary>
        /// Character index where a mouse selection began, or -1 when no character cell was pressed.
        /// SetPivotItem sets it. GetPivotItem, SelectRange, DoesDragNeedScrollHorizontal and
        /// ItemNearestPoint read it.
        /// </summary>
        private int pivotCharacterIndex = -1;
        /// <summary>
        /// Set by OnTextChanged. Cleared by both Initialize overloads and by the Cancel button.
        /// </summary>
        private bool isTextDirty = false;
        private StateButtonGroup inputModeStateButtonGroup = null;
        /// <summary>
        /// Latched states of the on-screen modifier keys and Caps Lock, taken from each toggle
        /// button's check state. The Is*Pressed properties OR the modifier latches with
        /// Control.ModifierKeys, so either the screen key or the keyboard key counts.
        /// </summary>
        private bool isShiftKeyPressed = false;
        private bool isCapsLockOn = false;
        private bool isCtrlKeyPressed = false;
        private bool isAltKeyPressed = false;
        /// <summary>
        /// Guards ActivateItem between a press and ISelectionManager.OnMouseUp, which clears it.
        /// SelectItem sets it as well.
        /// </summary>
        private bool selectionInProgress = false;
        /// <summary>
        /// True while the pen hovers over or writes in the collector. It changes only on
        /// transitions, and each change repaints the collector element so that
        /// ResolveInkCollectorAppearance can pick the hover gradient.
        /// </summary>
        private bool cursorInRangeOfInkCollector = false;
        /// <summary>
        /// One slot per CachedBitmapIndex value. Each image keeps the stream it was loaded from in
        /// the matching slot of cachedBitmapStreams, and Dispose releases both together.
        /// </summary>
        private System.Drawing.Image[] cachedBitmaps = new System.Drawing.Image[14];
        private System.IO.Stream[] cachedBitmapStreams = new System.IO.Stream[14];
        /// <summary>
        /// Popup pads, built on first use by NumberPad and SymbolPad. Dispose unhooks their three
        /// handlers and drops the references.
        /// </summary>
        private UltraSymbolPad numberPad = null;
        private UltraSymbolPad symbolPad = null;
        private System.Windows.Forms.Timer symbolPadTimer = null;
        private System.Windows.Forms.Timer numberPadTimer = null;
        /// <summary>
        /// Hover flags for each pad and for the button that opens it. ManageSymbolPadTimer and
        /// ManageNumberPadTimer read them to decide whether the auto-close timer should run.
        /// </summary>
        private bool mouseInSymbolPadPopupButton = false;
        private bool mouseInNumberPadPopupButton = false;
        private bool mouseInSymbolPadPopup = false;
        private bool mouseInNumberPadPopup = false;
        /// <summary>
        /// Set once DropDownManager.DropDown has returned, and cleared by the matching close-up
        /// handler.
        /// </summary>
        private bool isSymbolPadPoppedUp = false;
        private bool isNumberPadPoppedUp = false;
        /// <summary>
        /// A request to open one pad while the other is open is saved here and replayed by the
        /// other pad's close-up handler. An empty rectangle and an empty point mean nothing is
        /// saved.
        /// </summary>
        private bool deferNumberPadPopupUntilSymbolPadClose = false;
        private System.Drawing.Rectangle deferredNumberPadPopupExclusionRect = System.Drawing.Rectangle.Empty;
        private System.Drawing.Point deferredNumberPadPopupLocation = System.Drawing.Point.Empty;
        private bool deferSymbolPadPopupUntilNumberPadClose = false;
        private System.Drawing.Rectangle deferredSymbolPadPopupExclusionRect = System.Drawing.Rectangle.Empty;
        private System.Drawing.Point deferredSymbolPadPopupLocation = System.Drawing.Point.Empty;
        /// <summary>
        /// Free-form editing uses a TextEditor and boxed editing uses a MaskEditor. Only the two
        /// Initialize overloads change this field, and the TextEditorBase getter swaps the editor
        /// object to match it.
        /// </summary>
        private EditingMode editingMode = Infragistics.Win.Ink.EditingMode.FreeForm;
        /// <summary>
        /// Each word list is built on its first request from the character class passed in, then
        /// cached for the life of the control.
        /// </summary>
        private Microsoft.Ink.WordList alphaWordList = null;
        private Microsoft.Ink.WordList alphaNumericWordList = null;
        private Microsoft.Ink.WordList numericWordList = null;
        /// <summary>
        /// Cached delegate handed out by SubObjectPropChangeHandler.
        /// </summary>
        private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

        // Nested Types
        private enum CachedBitmapIndex : int
        {
            /// <summary>
            /// Each value is a slot in cachedBitmaps and cachedBitmapStreams, and GetCachedBitmap
            /// maps it to an icon resource. NextIndex equals 14, the array length, so it is not a
            /// usable slot. A new icon needs a new value below it and larger arrays, and the loop
            /// in Dispose uses the same count.
            /// </summary>
            Undo = 0,
            Redo = 1,
            Cut = 2,
            Copy = 3,
            Paste = 4,
            LeftArrow = 5,
            RightArrow = 6,
            Cancel = 7,
            Commit = 8,
            Keyboard = 9,
            Ink = 10,
            Enter = 11,
            Correction = 12,
            CorrectionDelete = 13,

            NextIndex=14
        }

        /// <summary>
        /// Accessible object for the whole panel. Its children are the accessible direct child UI
        /// elements of the control element, plus, when text is shown, one extra child that stands
        /// for the character cell at the caret.
        /// </summary>
        protected class UltraPenInputPanelBaseAccessibleObject : Control.ControlAccessibleObject
        {
            // Methods
            public UltraPenInputPanelBaseAccessibleObject(UltraPenInputPanelBase panel)
                : base(panel)
            {
                // Stored so the overrides can walk the panel's element tree and read its editor.
                this.panel = panel;
            }

            public override AccessibleObject GetChild(int index)
            {
                // Only accessible, non-null children are counted. With three accessible children
                // and text shown, indexes 0 to 2 return those elements. The loop then ends with
                // accChildIndex at 3, which equals GetChildCount() - 1 = 3, so GetFocused is
                // returned.
                int accChildIndex = 0;
                foreach (UIElement childElement in panel.ControlUIElement.ChildElements)
                {
                    if ((childElement != null) && childElement.IsAccessibleElement)
                    {
                        if (accChildIndex == index)
                        {
                            return childElement.AccessibilityInstance;
                        }
                        accChildIndex++;
                    }
                }
                // Past the accessible UI elements, the last index maps to the focused character
                // cell. GetChildCount adds that extra slot only when text is displayed.
                if (accChildIndex == (GetChildCount() - 1))
                {
                    return GetFocused();
                }
                // Reached only when the count check fails, for example when no text is shown and
                // every element index has been passed.
                return base.GetChild(index);
            }

            public override int GetChildCount()
            {
                //'+1' to count the focused element

                int accChildIndex = 0;
                // This must count children exactly as GetChild and GetFocusedAccessibleObjectIndex
                // do, or the index of the focused slot will not line up across the three.
                foreach (UIElement childElement in panel.ControlUIElement.ChildElements)
                {
                    if ((childElement != null) && childElement.IsAccessibleElement)
                    {
                        accChildIndex++;
                    }
                }
                // The focused-cell slot exists only while the editor shows at least one character.
                if(panel.TextEditorBase.DisplayedTextLength>0)
                    accChildIndex++;

                return accChildIndex;
            }

            /// <summary>
            /// Can return null when the cell at the caret is missing or is not an accessible
            /// element.
            /// </summary>
            public override AccessibleObject GetFocused()
            {
                // Returns the first descendant UIElement that is accessible and
                // 'contains' the REAL FOCUS

                return panel.GetFocusedAccessibleObject();
            }

            // Properties
            public override string Description
            {
                get
                {
                    // Falls back to a localized description only when the base returns null. Name
                    // below follows the same rule with its own resource string.
                    string baseDescription = base.Description;
                    if (baseDescription == null)
                    {
                        baseDescription = SR.GetString("AccessibleDescriptionUltraPenInputPanel");
                    }
                    return baseDescription;
                }
            }

            public override string Name
            {
                get
                {
                    string baseName = base.Name;
                    if (baseName == null)
                    {
                        baseName = SR.GetString("AccessibleNameUltraPenInputPanel");
                    }
                    return baseName;
                }
            }

            public override AccessibleRole Role
            {
                get
                {
                    // The panel is always reported as a grouping with no states, whatever its
                    // focus or visibility.
                    return AccessibleRole.Grouping;
                }
            }

            public override AccessibleStates State
            {
                get
                {
                    return AccessibleStates.None;
                }
            }

            // Fields
            private UltraPenInputPanelBase panel;
        }

        // Properties
        protected override ControlUIElementBase ControlUIElement
        {
            // Created on the first read, with the control that IUltraControlInCharge returns.
            // Dispose sets the field to null, so a read after Dispose builds a new element.
            get
            {
                if (this.controlUIElement == null)
                {
                    this.controlUIElement = new UltraPenInputPanelUIElement(this, this.IUltraControlInCharge);
                }
                return this.controlUIElement;
            }
        }

        protected override System.Drawing.Size DefaultSize
        {
            get
            {
                // 401 by 161, the same values that InitializeControl assigns to Size.
                return new System.Drawing.Size(DEFAULT_CONTROLWIDTH, DEFAULT_CONTROLHEIGHT);
            }
        }

        /// <summary>
        /// Derived controls supply storage for these settings. The base class reads them when it
        /// resolves appearances, builds the recognition timer and switches input modes.
        /// OnSubObjectPropChanged tests each Has* flag before it reads the matching holder.
        /// </summary>
        protected internal abstract AppearanceBase ActiveMaskCharacterAppearance_Protected { get; set; }
        protected internal abstract AppearanceHolder ActiveMaskCharacterAppearanceHolder_Protected { get; }
        protected internal abstract AppearanceBase Appearance_Protected { get; set; }
        protected internal abstract AppearanceHolder AppearanceHolder_Protected { get; }
        protected internal abstract AppearancesCollection Appearances_Protected { get; set; }
        protected internal abstract AppearanceBase GesturePanelAppearance_Protected { get; set; }
        protected internal abstract AppearanceHolder GesturePanelAppearanceHolder_Protected { get; }

        protected internal abstract bool HasActiveMaskCharacterAppearance_Protected { get; }
        protected internal abstract bool HasAppearance_Protected { get; }
        protected internal abstract bool HasGesturePanelAppearance_Protected { get; }
        protected internal abstract bool HasInkAreaAppearance_Protected { get; }
        protected internal abstract bool HasInvalidMaskCharacterAppearance_Protected { get; }
        protected internal abstract bool HasMaskCharacterAppearance_Protected { get; }
        protected internal abstract bool HasTextAreaAppearance_Protected { get; }
        protected internal abstract AppearanceBase InkAreaAppearance_Protected { get; set; }
        protected internal abstract AppearanceHolder InkAreaAppearanceHolder_Protected { get; }
        protected internal abstract InputMode InputMode_Protected { get; set; }
        protected internal abstract AppearanceBase InvalidMaskCharacterAppearance_Protected { get; set; }
        protected internal abstract AppearanceHolder InvalidMaskCharacterAppearanceHolder_Protected { get; }
        protected internal abstract bool InputModeSelectable_Protected { get; set; }
        /// <summary>
        /// The control that is passed to the control UI element when that element is created.
        /// </summary>
        protected internal abstract IUltraControl IUltraControlInCharge { get; }
        protected internal abstract AppearanceBase MaskCharacterAppearance_Protected { get; set; }
        protected internal abstract AppearanceHolder MaskCharacterAppearanceHolder_Protected { get; }
        protected internal abstract bool PenPressureIgnored_Protected { get; set; }
        protected internal abstract int PenThickness_Protected { get; set; }
        protected internal abstract bool ShowGesturePanel_Protected { get; set; }
        protected internal abstract AppearanceBase TextAreaAppearance_Protected { get; set; }
        protected internal abstract AppearanceHolder TextAreaAppearanceHolder_Protected { get; }
        /// <summary>
        /// Used as a Timer.Interval in milliseconds, both when RecoTimer is built and again on
        /// every stroke. Timer.Interval rejects values below 1.
        /// </summary>
        protected internal abstract int TextRecognitionDelay_Protected { get; set; }

        /// <summary>
        /// Only the size is set here. The collectors, editor, timers and pads are created later by
        /// their getters, when first read.
        /// </summary>
        internal UltraPenInputPanelBase()
        {
            this.InitializeControl();
        }

        /// <summary>
        /// Each ink, editor, timer and pad object has its event handlers removed before it is
        /// disposed or dropped, so none of them keeps a delegate that points back to this control.
        /// Each field is then set to null.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.controlUIElement != null)
                {
                    this.controlUIElement.Dispose();
                    this.controlUIElement = null;
                }
                if (inkCollector != null)
                {
                    inkCollector.Stroke -= new InkCollectorStrokeEventHandler(this.OnInkCollectorStroke);
                    inkCollector.CursorOutOfRange -= new InkCollectorCursorOutOfRangeEventHandler(this.OnInkCollectorCursorOutOfRange);
                    inkCollector.NewInAirPackets -= new InkCollectorNewInAirPacketsEventHandler(this.OnInkCollectorNewInAirPackets);
                    inkCollector.CursorDown -= new InkCollectorCursorDownEventHandler(this.OnInkCollectorCursorDown);

                    inkCollector.Dispose();
                    inkCollector = null;
                }
                if (gestureInkCollector != null)
                {
                    gestureInkCollector.Gesture -= new InkCollectorGestureEventHandler(this.OnGestureInkCollectorGesture);

                    gestureInkCollector.Dispose();
                    gestureInkCollector = null;
                }
                if (textEditorBase != null)
                {
                    textEditorBase.OnSelectionChanged -= new EventHandler(this.OnTextSelectionChanged);
                    textEditorBase.OnTextChanged -= new EventHandler(this.OnTextChanged);
                    textEditorBase.OnScrollPositionChanged -= new EventHandler(this.OnTextScrollPositionChanged);

                    textEditorBase.Dispose();
                    textEditorBase = null;
                }
                if (recoTimer != null)
                {
                    // The recognition timer is stopped and unhooked, so no tick can reach
                    // RecognizeText after teardown.
                    recoTimer.Stop();
                    recoTimer.Tick -= new EventHandler(this.OnRecoTimerTick);
                    recoTimer = null;
                }
                // Loops over all 14 cache slots, which matches CachedBitmapIndex.NextIndex.
                for (int i = 0; i < 14; i++)
                {
                    if (this.cachedBitmaps[i] != null)
                    {
                        // Each image is disposed before its stream is closed, because an image
                        // loaded from a stream can still read from it.
                        this.cachedBitmaps[i].Dispose();
                        this.cachedBitmaps[i] = null;
                    }
                    if (this.cachedBitmapStreams[i] != null)
                    {
                        this.cachedBitmapStreams[i].Close();
                        this.cachedBitmapStreams[i] = null;
                    }
                }
                if (symbolPad != null)
                {
                    symbolPad.SymbolButtonClick -= new UltraSymbolPad.SymbolButtonClickEventHandler(this.OnSymbolButtonClick);
                    symbolPad.MouseEnter -= new EventHandler(this.OnSymbolPadMouseEnter);
                    symbolPad.MouseLeave -= new EventHandler(this.OnSymbolPadMouseLeave);

                    // The pads are unhooked and their references dropped here, but they are not
                    // disposed in this method.
                    symbolPad = null;
                }
                if (numberPad != null)
                {
                    numberPad.SymbolButtonClick -= new UltraSymbolPad.SymbolButtonClickEventHandler(this.OnSymbolButtonClick);
                    numberPad.MouseEnter -= new EventHandler(this.OnNumberPadMouseEnter);
                    numberPad.MouseLeave -= new EventHandler(this.OnNumberPadMouseLeave);

                    numberPad = null;
                }
                if (symbolPadTimer != null)
                {
                    symbolPadTimer.Stop();
                    symbolPadTimer.Tick -= new EventHandler(this.OnSymbolPadTimerTick);

                    symbolPadTimer = null;
                }
                if (numberPadTimer != null)
                {
                    numberPadTimer.Stop();
                    numberPadTimer.Tick -= new EventHandler(this.OnNumberPadTimerTick);

                    numberPadTimer = null;
                }
            }
            // base.Dispose runs whether disposing is true or false. Only the managed release above
            // depends on the flag.
            base.Dispose(disposing);
        }

        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            base.OnPropertyChanged(e);

            // In this method only the four structural properties rebuild child elements.
            // Appearances and every other property are left to the base implementation.
            switch ((PropertyIds)e.ChangeInfo.PropId)
            {
                case PropertyIds.Appearance:
                case PropertyIds.InputMode:
                case PropertyIds.InputModeSelectable:
                case PropertyIds.ShowGesturePanel:

                    // Structural property changes rebuild the child elements, because the layout
                    // depends on these settings.
                    if (ControlUIElement != null)
                    {
                        ControlUIElement.DirtyChildElements(true);
                    }
                    break;

                case PropertyIds.Appearances:
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// Creates one delegate for OnSubObjectPropChanged on the first read and returns that same
        /// instance on every later read.
        /// </summary>
        protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
        {
            get
            {
                if ( this.subObjectPropChangeHandler == null )
                    this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );

                return this.subObjectPropChangeHandler;
            }
        }

        protected void OnSubObjectPropChanged( Shared.PropChangeInfo propChangeInfo )
        {
            // Changes that arrive before the handle is created are ignored. The collectors read
            // the appearance when they are created.
            if (!base.Created)
            {
                return;
            }

            // Each appearance is matched by identity against its holder's root object. The first
            // match handles the change and returns.
            if (this.HasAppearance_Protected &&
                (object)propChangeInfo.Source == AppearanceHolder_Protected.RootAppearance)
            {
                // The change is reported as a property change of the panel itself before the
                // elements are rebuilt.
                this.NotifyPropChange(PropertyIds.Appearance, propChangeInfo);
                this.ControlUIElement.DirtyChildElements();
                return;
            }

            if (this.HasGesturePanelAppearance_Protected &&
                (object)propChangeInfo.Source == GesturePanelAppearanceHolder_Protected.RootAppearance)
            {
                this.NotifyPropChange(PropertyIds.GesturePanelAppearance, propChangeInfo);

                // The gesture panel's fore color is also the color of the gesture ink, so
                // keep the gesture ink collector's drawing color in step with it
                //
                if (propChangeInfo.FindPropId(Infragistics.Win.AppearancePropIds.ForeColor) != null)
                {
                    // Only ForeColor is requested, so the resolve call fills just that property
                    // and none of its other defaults run.
                    AppearanceData appearance = new AppearanceData();
                    AppearancePropFlags requestedProps = AppearancePropFlags.ForeColor;

                    this.ResolveGesturePanelAppearance(ref appearance, ref requestedProps);

                    // The gesture ink color follows the gesture panel fore color, which falls back
                    // to GrayText.
                    this.GestureInkCollector.DefaultDrawingAttributes.Color = appearance.ForeColor;
                }

                // Child elements are rebuilt for a gesture panel appearance change only in
                // free-form ink mode. In other modes only the notification and the gesture ink
                // color update happen.
                if (this.EditingMode == EditingMode.FreeForm &&
                    this.InputMode_Protected == Infragistics.Win.Ink.InputMode.Ink)
                {
                    this.ControlUIElement.DirtyChildElements();
                }
                return;
            }

            if (this.HasInkAreaAppearance_Protected &&
                (object)propChangeInfo.Source == InkAreaAppearanceHolder_Protected.RootAppearance)
            {
                this.NotifyPropChange(PropertyIds.InkAreaAppearance, propChangeInfo);

                // The ink area's fore color is also the color of the collected ink, so
                // keep the ink collector's drawing color in step with it
                //
                if (propChangeInfo.FindPropId(Infragistics.Win.AppearancePropIds.ForeColor) != null)
                {
                    AppearanceData appearance = new AppearanceData();
                    AppearancePropFlags requestedProps = AppearancePropFlags.ForeColor;

                    this.ResolveInkCollectorAppearance(ref appearance, ref requestedProps);

                    // The ink color follows the resolved ink area fore color. It is GrayText when
                    // no recognizer is available.
                    this.InkCollector.DefaultDrawingAttributes.Color = appearance.ForeColor;
                }

                // The elements are rebuilt for every ink area appearance change, whether or not
                // the fore color changed.
                this.ControlUIElement.DirtyChildElements();
                return;
            }

            if (this.HasTextAreaAppearance_Protected &&
                (object)propChangeInfo.Source == TextAreaAppearanceHolder_Protected.RootAppearance)
            {
                this.NotifyPropChange(PropertyIds.TextAreaAppearance, propChangeInfo);
                this.ControlUIElement.DirtyChildElements();
                return;
            }
            if (this.HasMaskCharacterAppearance_Protected &&
                (object)propChangeInfo.Source == MaskCharacterAppearanceHolder_Protected.RootAppearance)
            {
                this.NotifyPropChange(PropertyIds.MaskCharacterAppearance, propChangeInfo);
                this.ControlUIElement.DirtyChildElements();
                return;
            }
            if (this.HasActiveMaskCharacterAppearance_Protected &&
                (object)propChangeInfo.Source == ActiveMaskCharacterAppearanceHolder_Protected.RootAppearance)
            {
                this.NotifyPropChange(PropertyIds.ActiveMaskCharacterAppearance, propChangeInfo);
                this.ControlUIElement.DirtyChildElements();
                return;
            }
            if (this.HasInvalidMaskCharacterAppearance_Protected &&
                (object)propChangeInfo.Source == InvalidMaskCharacterAppearanceHolder_Protected.RootAppearance)
            {
                this.NotifyPropChange(PropertyIds.InvalidMaskCharacterAppearance, propChangeInfo);
                this.ControlUIElement.DirtyChildElements();
                return;
            }
        }

        /// <summary>
        /// No setter. Initialize writes the field directly.
        /// </summary>
        internal EditingMode EditingMode
        {
            get
            {
                return this.editingMode;
            }
        }

        internal InkCollector GestureInkCollector
        {
            get
            {
                if (this.gestureInkCollector == null)
                {
                    // The gesture collector is tied to the gesture panel's window handle, so
                    // reading it creates the panel and its handle. It starts disabled.
                    this.gestureInkCollector = new InkCollector(this.GesturePanelControl.Handle);
                    // Enabled is false, so no gestures are collected until the collector is turned
                    // on elsewhere.
                    this.gestureInkCollector.Enabled = false;
                    try
                    {
                        // Gesture setup failures are ignored, so on systems without gesture
                        // support the collector exists but recognizes no gestures.
                        this.gestureInkCollector.CollectionMode = CollectionMode.InkAndGesture;
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.DownLeft, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.DownRight, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.Curlicue, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.DoubleCurlicue, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.DoubleCircle, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.SemiCircleLeft, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.SemiCircleRight, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.Left, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.Right, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.UpLeftLong, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.UpRightLong, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.DownLeftLong, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.DownRightLong, true);
                        this.gestureInkCollector.SetGestureStatus(ApplicationGesture.ChevronUp, true);
                    }
                    catch
                    {
                    }

                    // Two handlers are attached. Gesture runs the mapped editing command, and
                    // Stroke cancels each stroke so the ink is not kept.
                    this.gestureInkCollector.Gesture += new InkCollectorGestureEventHandler(this.OnGestureInkCollectorGesture);
                    this.gestureInkCollector.Stroke += new InkCollectorStrokeEventHandler(this.OnGestureInkCollectorStroke);

                    // Force the stroke color to match the Gesture Panel Fore Color
                    AppearanceData appearance = new AppearanceData();
                    AppearancePropFlags requestedProps = AppearancePropFlags.ForeColor;

                    // The same fore color resolution as in OnSubObjectPropChanged, which keeps
                    // this color in step after later appearance changes.
                    this.ResolveGesturePanelAppearance(ref appearance, ref requestedProps);

                    this.gestureInkCollector.DefaultDrawingAttributes.Color = appearance.ForeColor;
                }
                return this.gestureInkCollector;
            }
        }

        internal Panel GesturePanelControl
        {
            get
            {
                if (this.gesturePanelControl == null)
                {
                    // Added to this control's Controls and placed at (0,0), 375 by 155, but
                    // hidden. Reading GestureInkCollector creates this panel and its window
                    // handle.
                    this.gesturePanelControl = new Panel();
                    this.gesturePanelControl.BackColor = System.Drawing.Color.Transparent;
                    this.Controls.Add(this.gesturePanelControl);
                    this.gesturePanelControl.Location = GESTUREPANEL_LOCATION;
                    this.gesturePanelControl.Size = GESTUREPANEL_SIZE;
                    this.gesturePanelControl.Visible = false;
                }
                return this.gesturePanelControl;
            }
        }

        internal InkCollector InkCollector
        {
            get
            {
                if (this.inkCollector == null)
                {
                    // This reads Handle, which forces the control's window to be created. Ink is
                    // accepted only inside the collector rectangle at (0,7), size 282x54.
                    this.inkCollector = new InkCollector(this.Handle);
                    // RecognizeText is where collection is switched back on, and only when a
                    // recognizer exists and the input mode is Ink.
                    this.inkCollector.Enabled = false;
                    this.inkCollector.SetWindowInputRectangle(new System.Drawing.Rectangle(INKCOLLECTOR_LOCATION, INKCOLLECTOR_SIZE));
                    this.inkCollector.Stroke += new InkCollectorStrokeEventHandler(this.OnInkCollectorStroke);
                    this.inkCollector.CursorOutOfRange += new InkCollectorCursorOutOfRangeEventHandler(this.OnInkCollectorCursorOutOfRange);
                    this.inkCollector.NewInAirPackets += new InkCollectorNewInAirPacketsEventHandler(this.OnInkCollectorNewInAirPackets);
                    this.inkCollector.CursorDown += new InkCollectorCursorDownEventHandler(this.OnInkCollectorCursorDown);

                    AppearanceData appearance = new AppearanceData();
                    AppearancePropFlags requestedProps = AppearancePropFlags.ForeColor;

                    // The field is already set when this runs. Resolving ForeColor can read
                    // IsInkRecognitionAvailable, whose first read reaches RecognizerContext and
                    // reads InkCollector again. That read returns this collector instead of
                    // building a second one.
                    this.ResolveInkCollectorAppearance(ref appearance, ref requestedProps);

                    this.inkCollector.DefaultDrawingAttributes.Color = appearance.ForeColor;
                }
                return this.inkCollector;
            }
        }

        internal StateButtonGroup InputModeStateButtonGroup
        {
            get
            {
                if (this.inputModeStateButtonGroup == null)
                {
                    this.inputModeStateButtonGroup = new StateButtonGroup(false);
                }
                return this.inputModeStateButtonGroup;
            }
        }

        internal bool IsAltKeyPressed
        {
            get
            {
                // True when Alt is held on the keyboard or latched by the on-screen Alt key.
                // IsCtrlKeyPressed and IsShiftKeyPressed follow the same rule for their keys.
                return ((Control.ModifierKeys & Keys.Alt) == Keys.Alt || this.isAltKeyPressed);
            }
        }

        internal bool IsCapsLockOn
        {
            get
            {
                return ((Control.ModifierKeys & Keys.CapsLock) == Keys.CapsLock || this.isCapsLockOn);
            }
        }

        internal bool IsCtrlKeyPressed
        {
            get
            {
                return ((Control.ModifierKeys & Keys.Control) == Keys.Control || this.isCtrlKeyPressed);
            }
        }

        internal bool IsCursorInRangeOfInkCollector
        {
            get
            {
                // Set and cleared by the collector's in-air, stroke and out-of-range handlers.
                return this.cursorInRangeOfInkCollector;
            }
        }

        /// <summary>
        /// Digit and punctuation keys ignore Caps Lock and follow Shift only.
        /// </summary>
        internal bool IsDoubleCharacterKeyShifted
        {
            get
            {
                return this.IsShiftKeyPressed;
            }
        }

        internal bool IsSingleCharacterKeyShifted
        {
            get
            {
                // Letters are shifted when exactly one of Shift and Caps Lock is active, which is
                // XOR: Shift together with Caps gives lower case.
                if (this.IsShiftKeyPressed && !this.IsCapsLockOn)
                {
                    return true;
                }
                if (!this.IsShiftKeyPressed && this.IsCapsLockOn)
                {
                    return true;
                }
                return false;
            }
        }

        internal bool IsShiftKeyPressed
        {
            get
            {
                return (((Control.ModifierKeys & Keys.Shift) == Keys.Shift) || (this.isShiftKeyPressed));
            }
        }

        internal MaskEditor MaskEditor
        {
            get
            {
                // Null while in free-form mode, because the editor is then a TextEditor. Reading
                // it in boxed mode can create the MaskEditor.
                return (this.TextEditorBase as MaskEditor);
            }
        }

        internal UltraSymbolPad NumberPad
        {
            get
            {
                if (this.numberPad == null)
                {
                    // The two numbers passed to UltraSymbolPad multiply to the label count: 4 × 3
                    // = 12 here, and 5 × 6 = 30 for the symbol pad. Both pads report clicks to
                    // OnSymbolButtonClick, which inserts the label text.
                    this.numberPad = new UltraSymbolPad(4, 3, new string[] { "7", "8", "9", "4", "5", "6", "1", "2", "3", ",", "0", "." });
                    this.numberPad.SymbolButtonClick += new UltraSymbolPad.SymbolButtonClickEventHandler(this.OnSymbolButtonClick);
                    this.numberPad.MouseEnter += new EventHandler(this.OnNumberPadMouseEnter);
                    this.numberPad.MouseLeave += new EventHandler(this.OnNumberPadMouseLeave);
                    // The accessible role and the localized name are set once, at creation.
                    this.numberPad.AccessibleRole = AccessibleRole.Grouping;
                    this.numberPad.AccessibleName = SR.GetString("AccessibleNameNumericPad");
                }
                return this.numberPad;
            }
        }

        internal Timer NumberPadTimer
        {
            get
            {
                if (this.numberPadTimer == null)
                {
                    this.numberPadTimer = new Timer();
                    this.numberPadTimer.Interval = NUMBER_PAD_TIMER_INTERVAL;
                    this.numberPadTimer.Tick += new EventHandler(this.OnNumberPadTimerTick);
                }
                return this.numberPadTimer;
            }
        }

        internal Timer RecoTimer
        {
            get
            {
                if (this.recoTimer == null)
                {
                    this.recoTimer = new Timer();
                    // The interval is read once here. OnInkCollectorStroke reassigns it before
                    // each start, so later delay changes still apply.
                    this.recoTimer.Interval = this.TextRecognitionDelay_Protected;
                    this.recoTimer.Tick += new EventHandler(this.OnRecoTimerTick);
                }
                return this.recoTimer;
            }
        }

        internal UltraSymbolPad SymbolPad
        {
            get
            {
                if (this.symbolPad == null)
                {
                    this.symbolPad = new UltraSymbolPad(5, 6, new string[] { "£", "-", "_", "=", "+", "|", "¥", "&", "*", "(", ")", "?", 
                        "$", "!", "@", "#", "[", "]", "¢", ";", ":", "'", "\"", ">", "%", ",", ".", "/", "\\", "<" });
                    this.symbolPad.SymbolButtonClick += new UltraSymbolPad.SymbolButtonClickEventHandler(this.OnSymbolButtonClick);
                    this.symbolPad.MouseEnter += new EventHandler(this.OnSymbolPadMouseEnter);
                    this.symbolPad.MouseLeave += new EventHandler(this.OnSymbolPadMouseLeave);
                    this.symbolPad.AccessibleRole = AccessibleRole.Grouping;
                    this.symbolPad.AccessibleName = SR.GetString("AccessibleNameSymbolPad");
                }
                return this.symbolPad;
            }
        }

        internal Timer SymbolPadTimer
        {
            get
            {
                if (this.symbolPadTimer == null)
                {
                    this.symbolPadTimer = new Timer();
                    this.symbolPadTimer.Interval = SYMBOL_PAD_TIMER_INTERVAL;
                    this.symbolPadTimer.Tick += new EventHandler(this.OnSymbolPadTimerTick);
                }
                return this.symbolPadTimer;
            }
        }

        internal TextEditor TextEditor
        {
            get
            {
                // Null while in boxed mode, because the editor is then a MaskEditor.
                return (this.TextEditorBase as TextEditor);
            }
        }

        internal TextEditorBase TextEditorBase
        {
            get
            {
                if (this.EditingMode == EditingMode.FreeForm)
                {
                    // The editor type follows EditingMode: free form uses TextEditor and boxed
                    // uses MaskEditor. When the mode changes, the old editor is unhooked and
                    // dropped (not disposed) and a new one is created on the next access.
                    if (this.textEditorBase != null && !(this.textEditorBase is TextEditor))
                    {
                        this.textEditorBase.OnSelectionChanged -= new EventHandler(this.OnTextSelectionChanged);
                        this.textEditorBase.OnTextChanged -= new EventHandler(this.OnTextChanged);
                        this.textEditorBase.OnScrollPositionChanged -= new EventHandler(this.OnTextScrollPositionChanged);

                        this.textEditorBase = null;
                    }
                    if (this.textEditorBase == null)
                    {
                        // Each editor is given the width of its own editor rectangle, 387 in both
                        // modes, and the same three handlers are attached.
                        this.textEditorBase = new TextEditor(this, UltraPenInputPanelBase.TEXTEDITOR_SIZE.Width);
                        this.textEditorBase.OnSelectionChanged += new EventHandler(this.OnTextSelectionChanged);
                        this.textEditorBase.OnTextChanged += new EventHandler(this.OnTextChanged);
                        this.textEditorBase.OnScrollPositionChanged += new EventHandler(this.OnTextScrollPositionChanged);
                    }
                }
                else
                {
                    if (this.textEditorBase != null && !(this.textEditorBase is MaskEditor))
                    {
                        this.textEditorBase.OnSelectionChanged -= new EventHandler(this.OnTextSelectionChanged);
                        this.textEditorBase.OnTextChanged -= new EventHandler(this.OnTextChanged);
                        this.textEditorBase.OnScrollPositionChanged -= new EventHandler(this.OnTextScrollPositionChanged);

                        this.textEditorBase = null;
                    }
                    if (this.textEditorBase == null)
                    {
                        this.textEditorBase = new MaskEditor(this, UltraPenInputPanelBase.MASKTEXTEDITOR_SIZE.Width);
                        this.textEditorBase.OnSelectionChanged += new EventHandler(this.OnTextSelectionChanged);
                        this.textEditorBase.OnTextChanged += new EventHandler(this.OnTextChanged);
                        this.textEditorBase.OnScrollPositionChanged += new EventHandler(this.OnTextScrollPositionChanged);
                    }
                }

                return this.textEditorBase;
            }
        }

        protected internal Microsoft.Ink.RecognizerContext GestureRecognizerContext
        {
            get
            {
                // Like RecognizerContext, creation is tried only once. A machine without
                // recognizer support keeps returning null.
                if (this.gestureRecognizerContext == null && !this.gestureRecognizerContextCreationAttempted)
                {
                    try
                    {
                        try
                        {
                            // Unlike RecognizerContext, there is no fallback search when the
                            // default recognizer is missing, and no guide is set on this context.
                            Microsoft.Ink.Recognizer defaultRecognizer = new Microsoft.Ink.Recognizers().GetDefaultRecognizer();
                            gestureRecognizerContext = defaultRecognizer.CreateRecognizerContext();
                        }
                        catch
                        {
                            // It is possible that language services are not installed on the machine
                        }
                    }
                    finally
                    {
                        this.gestureRecognizerContextCreationAttempted = true;
                    }
                }
                return this.gestureRecognizerContext;
            }
        }

        /// <summary>
        /// This property contains the RecognizerContext used to perform ink-based text recognition on
        /// the input ink.
        /// </summary>
        protected internal Microsoft.Ink.RecognizerContext RecognizerContext
        {
            get
            {
                // Creation is tried only once. After a failure the context stays null and
                // IsInkRecognitionAvailable reports false for the life of the control.
                if (this.recognizerContext == null && !this.recognizerContextCreationAttempted)
                {
                    try
                    {
                        try
                        {
                            // If GetDefaultRecognizer throws rather than returning null, the
                            // fallback search is skipped and the outer catch ends the attempt with
                            // no context.
                            Microsoft.Ink.Recognizer theRecognizer = new Microsoft.Ink.Recognizers().GetDefaultRecognizer();
                            if (theRecognizer == null)
                            {
                                try
                                {
                                    Microsoft.Ink.Recognizers tempRecognizers = new Microsoft.Ink.Recognizers();
                                    Microsoft.Ink.Recognizer tempRecog;

                                    // The fallback walks every installed recognizer. An exception
                                    // while enumerating is swallowed and leaves theRecognizer
                                    // null, so no context is created.
                                    foreach (Microsoft.Ink.Recognizer rec in tempRecognizers)
                                    {
                                        tempRecog = rec;
                                        if (tempRecog.Languages != null)
                                        {
                                            foreach (int lang in tempRecog.Languages)
                                            {
                                                // If there is no default recognizer, use the first
                                                // installed recognizer whose Languages list contains
                                                // the value 9.
                                                if (lang == 9)
                                                {
                                                    theRecognizer = tempRecog;
                                                    break;
                                                }
                                            }
                                            // The inner break only leaves the language loop, so
                                            // the recognizer loop needs its own break to stop at
                                            // the first match.
                                            if (theRecognizer != null) break;
                                        }
                                    }
                                }
                                catch {}
                            }

                            if (theRecognizer != null)
                                this.recognizerContext = theRecognizer.CreateRecognizerContext();

                            if (this.recognizerContext != null)
                            {
                                System.Drawing.Rectangle rectWindowInput;
                                // The guide midline is the text midline height in pixels (22 + 1 =
                                // 23), converted to ink space. This call builds InkCollector, and
                                // so the window handle, if they do not exist yet.
                                Point guidePoint = this.PixelPointToInkSpacePoint(new Point(0, INKCOLLECTOR_TEXTMIDLINE_HEIGHT));
                                // The collector rectangle set in the InkCollector getter, (0,7)
                                // and 282 by 54, is read back in pixels.
                                this.InkCollector.GetWindowInputRectangle(out rectWindowInput);
                                System.Drawing.Rectangle guideRectThisLine = this.PixelRectToInkSpaceRect(rectWindowInput);

                                // The writing box and the drawn box are both the whole collector
                                // input rectangle, converted from pixels to ink space, with no
                                // rows or columns. Any exception here leaves the context without a
                                // guide and falls through to the outer catch.
                                RecognizerGuide guide = new RecognizerGuide(0, 0, guidePoint.Y,
                                    guideRectThisLine,
                                    guideRectThisLine);

                                this.recognizerContext.Guide = guide;
                            }
                        }
                        catch
                        {
                            // It is possible that the recognition language services aren't installed
                            // The control simply won't display ink recognition guides if they aren't
                        }
                    }
                    finally
                    {
                        recognizerContextCreationAttempted = true;
                    }
                }
                return this.recognizerContext;
            }
        }
        [LocalizedDescription("LD_UltraPenInputPanelBase_P_IsInkRecognitionAvailable")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [LocalizedCategory("LC_Behavior")]
        public bool IsInkRecognitionAvailable
        {
            get
            {
                // The first read runs the one-time creation attempt, which can also create
                // InkCollector and this control's window handle.
                return RecognizerContext != null;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [LocalizedCategory("LC_Data")]
        [LocalizedDescription("LD_UltraPenInputPanelBase_P_IsTextDirty")]
        public bool IsTextDirty
        {
            get
            {
                return this.isTextDirty;
            }
        }


        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [LocalizedCategory("LC_Data")]
        [LocalizedDescription("LD_UltraPenInputPanelBase_P_Text")]
        public override string Text
        {
            get
            {
                // Reading Text goes through TextEditorBase, so it can create the editor for the
                // current editing mode.
                return this.TextEditorBase.Text;
            }

            set
            {
                // The text is always set through Initialize, which also resets the editing mode,
                // the pending recognition, the pivot and the dirty flag.
                throw new System.NotSupportedException("Cannot set the UltraPenInputPanel's Text Property!  Use the Initialize method to set the UltraPenInputPanel's text and prepare the control for editing.");
            }
        }        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public UltraPenInputPanelUIElement UIElement
        {
            get
            {
                // Returns the field directly, so it is null before the first read of
                // ControlUIElement and after Dispose.
                return this.controlUIElement;
            }
        }

        // Methods
        public void Initialize(string text)
        {
            // The mode must be set before TextEditor is read, because that getter builds the
            // editor for the current mode. Otherwise the cast could return null.
            this.editingMode = Infragistics.Win.Ink.EditingMode.FreeForm;

            this.TextEditor.Initialize(text);

            // Stopping the timer cancels a pending tick only. Strokes already in the collector are
            // not removed here, so they are recognized with the next batch.
            RecoTimer.Stop();
            
            this.pivotCharacterIndex = -1;

            // The flag is cleared after the editor has loaded the text, so a change event raised
            // during loading does not leave the panel marked dirty.
            this.isTextDirty = false;
        }

        /// <summary>
        /// Sets up boxed editing against a host mask editor. The embeddable element goes straight
        /// to MaskEditor.Initialize and is not stored by this class.
        /// </summary>
        public void Initialize(string text, EditorWithMask editorWithMask, EmbeddableUIElementBase embeddableElement)
        {
            // A null mask editor falls back to free-form editing.
            if (editorWithMask == null)
            {
                // Initialize(text) sets free-form mode, so a null mask editor leaves the panel in
                // free-form editing even if it was boxed before.
                Initialize(text);
                return;
            }
            // Boxed mode must be set before MaskEditor is read, so the getter swaps in a
            // MaskEditor and the cast is not null.
            this.editingMode = Infragistics.Win.Ink.EditingMode.Boxed;

            this.MaskEditor.Initialize(text, editorWithMask, embeddableElement);

            RecoTimer.Stop();
            pivotCharacterIndex = -1;
            isTextDirty = false;
        }

        internal void Cancel()
        {
        }

        internal void Commit()
        {
        }

        /// <summary>
        /// Each Resolve method follows one pattern. Explicit appearances are merged first. Then
        /// every property that is still requested and was not set by a merge gets a built-in
        /// default, and its flag is cleared so the caller sees it as resolved. Here the defaults
        /// are the control background and the control's ForeColor.
        /// </summary>
        public void ResolveControlAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            this.MergeControlAppearance(ref appearance, ref requestedProps);

            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = PenInputPanelColors.ControlBackground;

                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            // Resolve ForeColor
            if (((requestedProps & AppearancePropFlags.ForeColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appearance.ForeColor = this.ForeColor;

                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
        }

        /// <summary>
        /// Unlike most Resolve methods, this one does not merge the control Appearance. Example: a
        /// selected, valid cell with nothing merged gets BackColor = ForeColor, ForeColor = the
        /// text area background, and a ControlText border, which inverts the normal colors.
        /// </summary>
        public void ResolveCharacterCellAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool isSelected, bool isValid, bool isActive, bool isEditableMaskChar)
        {
            // The merges run in order: active, then invalid, then mask-character appearance. The
            // earlier merges take precedence, because MergeData fills only the props still
            // requested.
            if (isActive)
            {
                // Example: an active, invalid, editable character merges the active, invalid and
                // mask appearances in that order. A BackColor from the active appearance is kept
                // even if the invalid appearance also sets one.
                ActiveMaskCharacterAppearance_Protected.MergeData(ref appearance, ref requestedProps);
            }
            if (!isValid)
            {
                InvalidMaskCharacterAppearance_Protected.MergeData(ref appearance, ref requestedProps);
            }

            if (isEditableMaskChar)
            {
                MaskCharacterAppearance_Protected.MergeData(ref appearance, ref requestedProps);
            }

            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                if (isSelected)
                {
                    appearance.BackColor = this.ForeColor;
                }
                else
                {
                    appearance.BackColor = System.Drawing.Color.Transparent;
                }
                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            // Resolve ForeColor
            if (((requestedProps & AppearancePropFlags.ForeColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                // An invalid character is shown in red even when it is selected.
                if (!isValid)
                {
                    appearance.ForeColor = System.Drawing.Color.Red;
                }
                else if (isSelected)
                {
                    appearance.ForeColor = PenInputPanelColors.TextAreaBackground;
                }
                else
                {
                    appearance.ForeColor = this.ForeColor;
                }
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }

            // Resolve BorderColor
            if (((requestedProps & AppearancePropFlags.BorderColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
            {
                if (!isValid)
                {
                    appearance.BorderColor = System.Drawing.Color.Red;
                }
                else if (isSelected)
                {
                    appearance.BorderColor = System.Drawing.SystemColors.ControlText;
                }
                else
                {
                    appearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
                }
                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
        }

        /// <summary>
        /// The gesture panel appearance takes precedence over the control appearance because it is
        /// merged first. The fallback is a vertical gradient from the dark collector shade to the
        /// light one, GrayText for the gesture ink, and the collector border color.
        /// </summary>
        public void ResolveGesturePanelAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            this.GesturePanelAppearance_Protected.MergeData(ref appearance, ref requestedProps);
            this.MergeControlAppearance(ref appearance, ref requestedProps);

            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = PenInputPanelColors.InkCollectorGradientDark;

                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            // Resolve BackGradientStyle
            if (((requestedProps & AppearancePropFlags.BackGradientStyle) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackGradientStyle))
            {
                appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;

                requestedProps &= ~AppearancePropFlags.BackGradientStyle;
            }

            // Resolve BackColor2
            if (((requestedProps & AppearancePropFlags.BackColor2) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor2))
            {
                appearance.BackColor2 = PenInputPanelColors.InkCollectorGradientLight;

                requestedProps &= ~AppearancePropFlags.BackColor2;
            }

            // Resolve ForeColor
            if (((requestedProps & AppearancePropFlags.ForeColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appearance.ForeColor = System.Drawing.SystemColors.GrayText;

                requestedProps &= ~AppearancePropFlags.ForeColor;
            }

            // Resolve BorderColor
            if (((requestedProps & AppearancePropFlags.BorderColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
            {
                appearance.BorderColor = PenInputPanelColors.InkCollectorBorder;

                requestedProps &= ~AppearancePropFlags.BorderColor;
            }            
        }

        public void ResolveInkAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // Only the control appearance is merged here. InkAreaAppearance_Protected is applied
            // to the collector instead, in ResolveInkCollectorAppearance.
            this.MergeControlAppearance(ref appearance, ref requestedProps);

            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = PenInputPanelColors.InkAreaBackground;

                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            // Resolve ForeColor
            if (((requestedProps & AppearancePropFlags.ForeColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appearance.ForeColor = this.ForeColor;

                requestedProps &= ~AppearancePropFlags.ForeColor;
            }            
        }

        /// <summary>
        /// The ink area appearance is merged ahead of the control appearance. Example for
        /// BackColor2: hovering without writing gives InkCollectorGradientDark2, writing gives
        /// Dark3 whether or not the pen is in range, and idle gives Dark.
        /// </summary>
        public void ResolveInkCollectorAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            this.InkAreaAppearance_Protected.MergeData(ref appearance, ref requestedProps);
            this.MergeControlAppearance(ref appearance, ref requestedProps);

            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = PenInputPanelColors.InkCollectorGradientLight;

                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            // Resolve BackGradientStyle
            if (((requestedProps & AppearancePropFlags.BackGradientStyle) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackGradientStyle))
            {
                appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;

                requestedProps &= ~AppearancePropFlags.BackGradientStyle;
            }

            // Resolve BackColor2
            if (((requestedProps & AppearancePropFlags.BackColor2) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor2))
            {
                // The lower gradient color shows the pen state: darkest while ink is being
                // collected, a middle shade while the pen hovers in range, and the base shade
                // otherwise.
                if (IsCursorInRangeOfInkCollector)
                {
                    // Reading CollectingInk creates the collector, and with it the window handle,
                    // if they do not exist yet.
                    if (InkCollector.CollectingInk)
                    {
                        appearance.BackColor2 = PenInputPanelColors.InkCollectorGradientDark3;
                    }
                    else
                    {
                        appearance.BackColor2 = PenInputPanelColors.InkCollectorGradientDark2;
                    }
                }
                else
                {
                    if (InkCollector.CollectingInk)
                    {
                        appearance.BackColor2 = PenInputPanelColors.InkCollectorGradientDark3;
                    }
                    else
                    {
                        appearance.BackColor2 = PenInputPanelColors.InkCollectorGradientDark;
                    }
                }
                requestedProps &= ~AppearancePropFlags.BackColor2;
            }

            // Resolve ForeColor
            if (((requestedProps & AppearancePropFlags.ForeColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                if (this.IsInkRecognitionAvailable)
                {
                    appearance.ForeColor = this.ForeColor;
                }
                else
                {
                    appearance.ForeColor = System.Drawing.SystemColors.GrayText;
                }
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }

            // Resolve BorderColor
            if (((requestedProps & AppearancePropFlags.BorderColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
            {
                appearance.BorderColor = PenInputPanelColors.InkCollectorBorder;

                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
        }

        public void ResolveKeyboardAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // Only the control appearance and two fixed defaults apply to the keyboard area.
            this.MergeControlAppearance(ref appearance, ref requestedProps);

            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = PenInputPanelColors.KeyboardAreaBackground;

                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            // Resolve ForeColor
            if (((requestedProps & AppearancePropFlags.ForeColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appearance.ForeColor = this.ForeColor;

                requestedProps &= ~AppearancePropFlags.ForeColor;
            }            
        }

        public void ResolveMainAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // Merges Appearance_Protected directly rather than through MergeControlAppearance. The
            // flag that method holds back is therefore merged from the control appearance here.
            this.Appearance_Protected.MergeData(ref appearance, ref requestedProps);

            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = PenInputPanelColors.MainAreaBackground;

                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            // Resolve ForeColor
            if (((requestedProps & AppearancePropFlags.ForeColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appearance.ForeColor = this.ForeColor;

                requestedProps &= ~AppearancePropFlags.ForeColor;
            }

            // Resolve BorderColor
            if (((requestedProps & AppearancePropFlags.BorderColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
            {
                // The main area border uses the resolved back color, so by default no border is
                // visible.
                appearance.BorderColor = appearance.BackColor;

                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
        }

        /// <summary>
        /// Nothing is merged, so BackColor is the only property filled here. Every other requested
        /// property stays requested for the caller.
        /// </summary>
        public void ResolveSystemButtonAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = PenInputPanelColors.SystemButtonAreaBackground;

                requestedProps &= ~AppearancePropFlags.BackColor;
            }
        }

        public void ResolveTextAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // The text area appearance is merged before the control appearance, so it wins where
            // both set a property.
            this.TextAreaAppearance_Protected.MergeData(ref appearance, ref requestedProps);

            this.MergeControlAppearance(ref appearance, ref requestedProps);

            // Resolve BackColor
            if (((requestedProps & AppearancePropFlags.BackColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appearance.BackColor = PenInputPanelColors.TextAreaBackground;

                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            // Resolve ForeColor
            if (((requestedProps & AppearancePropFlags.ForeColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appearance.ForeColor = this.ForeColor;

                requestedProps &= ~AppearancePropFlags.ForeColor;
            }

            // Resolve BorderColor
            if (((requestedProps & AppearancePropFlags.BorderColor) != 0) &&
                !appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
            {
                appearance.BorderColor = PenInputPanelColors.TextAreaBorder;

                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
        }

        private System.Drawing.Image GetCachedBitmap(CachedBitmapIndex index)
        {
            if (cachedBitmaps[(int)index] == null)
            {
                string bitmapResourceName;
                // Each listed index maps to the icon file of the same name in the switch below.
                switch (index)
                {
                    case CachedBitmapIndex.Undo:
                        bitmapResourceName = "Undo.ico";
                        break;
                    case CachedBitmapIndex.Redo:
                        bitmapResourceName = "Redo.ico";
                        break;
                    case CachedBitmapIndex.Cut:
                        bitmapResourceName = "Cut.ico";
                        break;
                    case CachedBitmapIndex.Copy:
                        bitmapResourceName = "Copy.ico";
                        break;
                    case CachedBitmapIndex.Paste:
                        bitmapResourceName = "Paste.ico";
                        break;
                    case CachedBitmapIndex.LeftArrow:
                        bitmapResourceName = "LeftArrow.ico";
                        break;
                    case CachedBitmapIndex.RightArrow:
                        bitmapResourceName = "RightArrow.ico";
                        break;
                    case CachedBitmapIndex.Cancel:
                        bitmapResourceName = "Cancel.ico";
                        break;
                    case CachedBitmapIndex.Commit:
                        bitmapResourceName = "Commit.ico";
                        break;
                    case CachedBitmapIndex.Keyboard:
                        bitmapResourceName = "Keyboard.ico";
                        break;
                    case CachedBitmapIndex.Ink:
                        bitmapResourceName = "Ink.ico";
                        break;
                    case CachedBitmapIndex.Enter:
                        bitmapResourceName = "Enter.ico";
                        break;
                    case CachedBitmapIndex.Correction:
                        bitmapResourceName = "Correction.ico";
                        break;
                    case CachedBitmapIndex.CorrectionDelete:
                        bitmapResourceName = "CorrectionDelete.ico";
                        break;
                        
                    default:
                        return null;
                }
                // The resource name is built from the UltraPenInputPanel type's namespace and the
                // icon file name. If the resource is missing the stream is null, no image is
                // cached, and the lookup is tried again on each call.
                Type thisType = typeof(UltraPenInputPanel);
                // typeof(UltraPenInputPanel) is used rather than GetType(), so the manifest lookup
                // always searches that type's assembly, whichever class derives from this base.
                cachedBitmapStreams[(int)index] = thisType.Module.Assembly.GetManifestResourceStream("Infragistics.Win.Ink.UltraPenInputPanel." + bitmapResourceName);
                Stream iconStream = cachedBitmapStreams[(int)index];
                if (iconStream != null)
                {
                    // The stream is kept open for the image's lifetime because an image loaded
                    // from a stream needs it. Both are released in Dispose.
                    cachedBitmaps[(int)index] = System.Drawing.Image.FromStream(iconStream);
                }
            }
            return cachedBitmaps[(int)index];
        }

        /// <summary>
        /// Returns the number of accessible child elements, which is the index of the extra
        /// focused-cell child used by the accessible object.
        /// </summary>
        private int GetFocusedAccessibleObjectIndex()
        {
            // The count equals the last child index of the accessible object when text is shown.
            // The text, scroll and selection handlers pass it to AccessibilityNotifyClients as the
            // child id.
            int accChildIndex = 0;

            foreach (UIElement childElement in ControlUIElement.ChildElements)
            {
                if ((childElement != null) && childElement.IsAccessibleElement)
                {
                    accChildIndex++;
                }
            }

            return accChildIndex;
        }

        private void ManageNumberPadTimer()
        {
            // A closed pad always has its timer stopped, whatever the hover flags say.
            if (!this.isNumberPadPoppedUp)
            {
                this.NumberPadTimer.Stop();
                return;
            }
            // The auto-close timer runs only while the pad is open and the mouse is neither over
            // the pad nor over its popup button. Entering either one stops the timer; leaving both
            // restarts the full 2000 ms interval.
            if ((this.mouseInNumberPadPopup || this.mouseInNumberPadPopupButton))
            {
                if (this.NumberPadTimer.Enabled)
                {
                    this.NumberPadTimer.Stop();
                }
            }
            else if (!this.NumberPadTimer.Enabled)
            {
                this.NumberPadTimer.Start();
            }
        }

        private void ManageSymbolPadTimer()
        {
            // The same rules as ManageNumberPadTimer, applied to the symbol pad and its button.
            if (!this.isSymbolPadPoppedUp)
            {
                this.SymbolPadTimer.Stop();
                return;
            }
            if ((this.mouseInSymbolPadPopup || this.mouseInSymbolPadPopupButton))
            {
                if (this.SymbolPadTimer.Enabled)
                {
                    this.SymbolPadTimer.Stop();
                }
            }
            else if (!this.SymbolPadTimer.Enabled)
            {
                this.SymbolPadTimer.Start();
            }
        }

        private void MergeControlAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // This flag bit is removed before merging the control Appearance and put back
            // afterwards, so the caller's request for it stays open for a later merge step or
            // default.
            const AppearancePropFlags excludedProp = (AppearancePropFlags)4096;

            bool restoreExcludedProp = false;

            // This property is not taken from the control's appearance.
            // 
            if ( ( requestedProps & excludedProp ) != 0 )
            {
                requestedProps &= ~excludedProp;
                restoreExcludedProp = true;
            }

            this.Appearance_Protected.MergeData(ref appearance, ref requestedProps);

            if (restoreExcludedProp)
                requestedProps |= excludedProp;
        }

        private void PopupNumberPad(System.Drawing.Rectangle exclusionRect, System.Drawing.Point location)
        {
            // The symbol and number pads share one drop-down slot. Opening the numbers while the
            // symbols are open saves this request and closes the symbols; the request is then
            // meant to be replayed from OnSymbolPadCloseup.
            if (this.isSymbolPadPoppedUp)
            {

                this.deferNumberPadPopupUntilSymbolPadClose = true;
                this.deferredNumberPadPopupExclusionRect = exclusionRect;
                this.deferredNumberPadPopupLocation = location;

                DropDownManager.CloseDropDown(this);
            }
            // FlatMode and SupportThemes are copied from the panel on every popup, so the pad
            // follows the panel's current settings.
            this.NumberPad.FlatMode = base.FlatMode;
            this.NumberPad.SupportThemes = base.SupportThemes;
            try
            {
                // Failures to drop down are swallowed. isNumberPadPoppedUp is set only after
                // DropDown returns, so a throw leaves the flag false and the close timer idle.
                DropDownManager.DropDown(this, this.NumberPad, null, new EventHandler(this.OnNumberPadCloseup), exclusionRect, this.NumberPad.Size, location, false, false, true, true, DropDownPosition.BelowExclusionRect, false);
                this.isNumberPadPoppedUp = true;
            }
            catch
            {
            }
        }

        private void PopupSymbolPad(System.Drawing.Rectangle exclusionRect, System.Drawing.Point location)
        {
            // Mirror of PopupNumberPad. An open number pad is closed first, and this request is
            // saved for OnNumberPadCloseup.
            if (this.isNumberPadPoppedUp)
            {
                this.deferSymbolPadPopupUntilNumberPadClose = true;
                this.deferredSymbolPadPopupExclusionRect = exclusionRect;
                this.deferredSymbolPadPopupLocation = location;

                DropDownManager.CloseDropDown(this);
            }
            this.SymbolPad.FlatMode = base.FlatMode;
            this.SymbolPad.SupportThemes = base.SupportThemes;
            try
            {
                DropDownManager.DropDown(this, this.SymbolPad, null, new EventHandler(this.OnSymbolPadCloseup), exclusionRect, this.SymbolPad.Size, location, false, false, true, true, DropDownPosition.BelowExclusionRect, false);
                this.isSymbolPadPoppedUp = true;
            }
            catch
            {
            }
        }

        /// <summary>
        /// This method performs the action of recognizing text based on the input ink in the InkCollector.  It
        /// leverages the Divider class to break the collected ink into words and then passes individual
        /// collections containing these words to the RecognizerContext to perform the recognition.
        /// </summary>
        private void RecognizeText()
        {
            // The timer is stopped first because Application.DoEvents below dispatches pending
            // messages. Otherwise a timer tick could run RecognizeText again inside this call.
            RecoTimer.Stop();

            // Spin the message loop until the pen lifts, so the stroke being drawn is part of the
            // ink sent to the recognizer; without this a half-drawn stroke would be split off or
            // lost. The loop has no timeout, so it keeps pumping while CollectingInk stays true.
            while (this.InkCollector.CollectingInk)
            {
                Application.DoEvents();
            }

            // Collection is turned off while the strokes are divided and recognized, so new ink
            // cannot be added to the Strokes collection that is being walked.
            this.InkCollector.Enabled = false;
            try
            {
                if (this.InkCollector.Ink.Strokes.Count < 1)
                {
                    return;
                }
                // Without a recognizer, the strokes are simply discarded in the finally block.
                if (this.RecognizerContext != null)
                {
                    try
                    {
                        Divider divider = new Divider(this.InkCollector.Ink.Strokes, RecognizerContext);
                        if (divider == null)
                        {
                            return;
                        }
                        DivisionResult result = divider.Divide();
                        if (result == null)
                        {
                            return;
                        }
                        // Each Segment unit is handled as one word: its strokes are recognized on
                        // their own and applied to the text together with their ink.
                        DivisionUnits unitsByType = result.ResultByType(InkDivisionType.Segment);
                        if (unitsByType != null)
                        {
                            RecognitionStatus status;
                            foreach (DivisionUnit unit in unitsByType)
                            {
                                // Units with no strokes are skipped. CopyFromOriginal leaves the
                                // strokes in the collector's Ink. They are deleted only once, by
                                // DeleteStrokes in the finally block, after every unit is done.
                                if (unit.Strokes.Count > 0)
                                {
                                    //Put the strokes that we are processing into an Ink object by 
                                    //extracting them from the strokes collection collected by the 
                                    //InkCollector.
                                    Microsoft.Ink.Ink ink =
                                        InkCollector.Ink.ExtractStrokes(unit.Strokes, ExtractFlags.CopyFromOriginal);

                                    //Create a new strokecollection and copy all the strokes from the ink 
                                    //object into it.  We are doing this, because we have to hand it to the 
                                    //recognizer context as a strokecollection.  Since we don't need it again
                                    //as an ink we just recreate it here.
                                    ink.CustomStrokes.Add("Main", ink.Strokes);
                                    // The recognizer context reads its input from a Strokes
                                    // collection that belongs to an Ink object, so the extracted
                                    // strokes are wrapped in a custom collection on the copied Ink
                                    // before being handed over.
                                    RecognizerContext.Strokes = ink.CustomStrokes["Main"];

                                    // EndInkInput tells the recognizer that no more strokes will
                                    // come for this unit, so Recognize returns a final result
                                    // rather than a partial one.
                                    RecognizerContext.EndInkInput();

                                    //Do the recognition
                                    RecognitionResult result1 = RecognizerContext.Recognize(out status);
                                    // Units that fail to recognize are skipped without any
                                    // message; the other units are still applied.
                                    if (status == RecognitionStatus.NoError)
                                    {
                                        result1.SetResultOnStrokes();
                                        // The unit's own RecognitionString is applied, not the
                                        // text of result1. result1 only tags the copied strokes
                                        // through SetResultOnStrokes.
                                        this.TextEditor.ApplyWordWithStrokes(unit.RecognitionString, ink);
                                    }
                                }
                            }
                        }
                    }
                    catch
                    {
                        // Recognition may not succeed due to limitations of the RecognitionGuide
                        // or internal errors within the recognizer
                    }
                }
            }
            finally
            {
                // The finally block always clears the collected ink and re-enables collection,
                // including on the early returns for no strokes or a null divider result.
                // Collection comes back on only when a recognizer exists and the panel is in ink
                // mode.
                InkCollector.Ink.DeleteStrokes();
                // The collector is disabled after recognition if the mode is no longer ink.
                this.InkCollector.Enabled = (this.IsInkRecognitionAvailable && this.InputMode_Protected == InputMode.Ink);

                // Force a repaint
                this.Refresh();
            }
        }

        /// <summary>
        /// Initializes the control with a set of default settings.
        /// </summary>
        protected internal void InitializeControl()
        {
            // Sets the default 401 by 161 size. Called from the constructor.
            this.Size = new System.Drawing.Size(DEFAULT_CONTROLWIDTH, DEFAULT_CONTROLHEIGHT);
        }

        /// <summary>
        /// Returns an AccessibleObject representing the control's main AccessibleObject.
        /// </summary>
        /// <remarks>
        /// <p class="body">The AccessibleObject returned by the base implementation of this member
        /// is the same object that is returned by the -read-only- <b>AccessibilityObject</b> property.
        /// In the base implementation this object is an instance of the <b>ControlAccessibleObject</b>
        /// class. Overriding this member allows inheritors to substitute their own <b>AccessibleObject</b>
        /// for the control's main <b>AccessibleObject</b>.</p>
        /// </remarks>
        /// <returns>An AccessibleObject representing the control's main AccessibleObject.</returns>
        protected override AccessibleObject CreateAccessibilityInstance()
        {
            // Replaces the standard control accessible object with
            // UltraPenInputPanelBaseAccessibleObject.
            return new UltraPenInputPanelBaseAccessibleObject(this);
        }

        /// <summary>
        /// Returns an AccessibleObject representing the specified UIElement of the control.
        /// </summary>
        /// <param name="element">A UIElement of the control for which an AccessibleObject is required.</param>
        /// <returns>An AccessibleObject representing the control's UIElement.</returns>
        protected internal virtual AccessibleObject CreateAccessibilityInstance(UIElement element)
        {
            // The specific element types are tested first because they return their own accessible
            // objects. The order matters if one element class derives from another.
            if (element is SystemButtonUIElement)
            {
                return (new SystemButtonUIElement.SystemButtonAccessibleObject(element as SystemButtonUIElement)).AccessibleObject;
            }
            if (element is CharacterCellUIElement)
            {
                return (new CharacterCellUIElement.CharacterCellAccessibleObject(element as CharacterCellUIElement)).AccessibleObject;
            }
            if (element is MaskCharacterCellUIElement)
            {
                return (new MaskCharacterCellUIElement.MaskCharacterCellAccessibleObject(element as MaskCharacterCellUIElement)).AccessibleObject;
            }

            // The value -1 stands for "no role"; branches that set no role pass it on unchanged.
            AccessibleRole role = (AccessibleRole)(-1);
            string name = null;
            // Area elements become groupings with a localized name. An element of no listed type
            // falls to the last branch, which names it by its runtime type and leaves the role at
            // -1.
            if (element is ButtonAreaUIElement)
            {
                role = AccessibleRole.Grouping;
                name = SR.GetString("AccessibleNameButtonArea");
            }
            else if (element is InkAreaUIElement)
            {
                role = AccessibleRole.Grouping;
                name = SR.GetString("AccessibleNameInkArea");
            }
            else if (element is KeyboardAreaUIElement)
            {
                role = AccessibleRole.Grouping;
                name = SR.GetString("AccessibleNameKeyboardArea");
            }
            else if (element is SystemButtonAreaUIElement)
            {
                role = AccessibleRole.Grouping;
                name = SR.GetString("AccessibleNameSystemButtonArea");
            }
            else if (element is ToolbarAreaUIElement)
            {
                role = AccessibleRole.Grouping;
                name = SR.GetString("AccessibleNameToolbarArea");
            }
            else if (element is CommandButtonExUIElement)
            {
                // An extended command button is named by its unshifted key text.
                name = (element as CommandButtonExUIElement).CommandButtonDescriptor.TextUnshifted;
                return (new ButtonUIElementBase.ButtonElementAccessibleObject(element as ButtonUIElementBase, name)).AccessibleObject;
            }
            else if (element is MainAreaUIElement)
            {
                role = AccessibleRole.Grouping;
                name = SR.GetString("AccessibleNameMainArea");
            }
            else if (element is TextEditorUIElement)
            {
                role = AccessibleRole.Grouping;
                name = SR.GetString("AccessibleNameTextEditorArea");
            }
            else if (element is TextCharacterAreaUIElement)
            {
                role = AccessibleRole.Text;
                name = SR.GetString("AccessibleNameTextCharacterArea");
            }
            else if (element is CommandButtonUIElement)
            {
                // Command buttons are named first by their key, then by their action, and last by
                // their own text. With a null descriptor the name stays null.
                CommandButtonDescriptor descriptor = (element as CommandButtonUIElement).CommandButtonDescriptor;
                if (descriptor != null)
                {
                    switch (descriptor.Key)
                    {
                        case Keys.Left:
                            name = SR.GetString("AccessibleNameKeyLeft");
                            break;
                        case Keys.Right:
                            name = SR.GetString("AccessibleNameKeyRight");
                            break;
                        case Keys.Up:
                            name = SR.GetString("AccessibleNameKeyUp");
                            break;
                        case Keys.Down:
                            name = SR.GetString("AccessibleNameKeyDown");
                            break;
                        case Keys.Enter:
                            name = SR.GetString("AccessibleNameKeyReturn");
                            break;
                        case Keys.Space:
                            name = SR.GetString("AccessibleNameKeySpace");
                            break;
                        case Keys.Back:
                            name = SR.GetString("AccessibleNameKeyBack");
                            break;
                        case Keys.Delete:
                            name = SR.GetString("AccessibleNameKeyDelete");
                            break;
                        default:

                            switch (descriptor.Action)
                            {
                                case CommandButtonAction.Undo:
                                    name = SR.GetString("UndoButton_Tooltip");
                                    break;
                                case CommandButtonAction.Redo:
                                    name = SR.GetString("RedoButton_Tooltip");
                                    break;
                                case CommandButtonAction.Cut:
                                    name = SR.GetString("CutButton_Tooltip");
                                    break;
                                case CommandButtonAction.Copy:
                                    name = SR.GetString("CopyButton_Tooltip");
                                    break;
                                case CommandButtonAction.Paste:
                                    name = SR.GetString("PasteButton_Tooltip");
                                    break;
                                case CommandButtonAction.InkMode:
                                    name = SR.GetString("InkModeButton_Tooltip");
                                    break;
                                case CommandButtonAction.KeyboardMode:
                                    name = SR.GetString("KeyboardModeButton_Tooltip");
                                    break;

                                default:
                                    name = (element as CommandButtonUIElement).Text;
                                    break;
                            }
                            break;
                    }

                }
                // this function is public and is exposed to subclasses so use the public base class of all 
                // button elements in the pen input panel so the subclasses can leverage this type secific logic
                return (new ButtonUIElementBase.ButtonElementAccessibleObject(element as ButtonUIElementBase, name)).AccessibleObject;
            }
            else if (element is TextAreaUIElement)
            {
                role = AccessibleRole.Grouping;
                name = SR.GetString("AccessibleNameTextArea");
            }
            else if (element is CorrectionButtonUIElement)
            {
                CorrectionButtonUIElement elem = element as CorrectionButtonUIElement;
                name = SR.GetString("AccessibleNameCorrectionButton");
                return (new ButtonUIElementBase.ButtonElementAccessibleObject((ButtonUIElementBase)elem, name)).AccessibleObject;
            }
            else
            {
                name = element.GetType().Name;
            }

            return (new UIElementAccessibleObject(element, role, name)).AccessibleObject;
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtyButtonAreaElement(bool invalidate)
        {
            // GetDescendant searches the control element's tree for the first element of the given
            // type. When that area is not in the current layout, the call does nothing. The other
            // Dirty methods below work the same way for their own area types.
            ButtonAreaUIElement area = this.ControlUIElement.GetDescendant(typeof(ButtonAreaUIElement)) as ButtonAreaUIElement;

            if (area != null)
            {
                area.DirtyChildElements(invalidate);
            }
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtyInkAreaElement(bool invalidate)
        {
            InkAreaUIElement area = this.ControlUIElement.GetDescendant(typeof(InkAreaUIElement)) as InkAreaUIElement;

            if (area != null)
            {
                area.DirtyChildElements(invalidate);
            }
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtyInkCollectorElement(bool invalidate)
        {
            InkCollectorUIElement toolbar = this.ControlUIElement.GetDescendant(typeof(InkCollectorUIElement)) as InkCollectorUIElement;

            if (toolbar != null)
            {
                toolbar.DirtyChildElements(invalidate);
            }
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtyKeyboardAreaElement(bool invalidate)
        {
            KeyboardAreaUIElement toolbar = this.ControlUIElement.GetDescendant(typeof(KeyboardAreaUIElement)) as KeyboardAreaUIElement;

            if (toolbar != null)
            {
                toolbar.DirtyChildElements(invalidate);
            }
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtyMaskAreaElement(bool invalidate)
        {
            MaskAreaUIElement toolbar = this.ControlUIElement.GetDescendant(typeof(MaskAreaUIElement)) as MaskAreaUIElement;

            if (toolbar != null)
            {
                toolbar.DirtyChildElements(invalidate);
            }
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtyTextAreaElement(bool invalidate)
        {
            TextAreaUIElement text = this.ControlUIElement.GetDescendant(typeof(TextAreaUIElement)) as TextAreaUIElement;

            if (text != null)
            {
                text.DirtyChildElements(invalidate);
            }
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtyTextEditorElement(bool invalidate)
        {
            TextEditorUIElement text = this.ControlUIElement.GetDescendant(typeof(TextEditorUIElement)) as TextEditorUIElement;

            if (text != null)
            {
                text.DirtyChildElements(invalidate);
            }
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtySystemButtonAreaElement(bool invalidate)
        {
            SystemButtonAreaUIElement text = this.ControlUIElement.GetDescendant(typeof(SystemButtonAreaUIElement)) as SystemButtonAreaUIElement;

            if (text != null)
            {
                text.DirtyChildElements(invalidate);
            }
        }

        /// <summary>
        /// Causes a know container UIElement to refresh its child elements.
        /// </summary>
        internal void DirtyToolbarAreaElement(bool invalidate)
        {
            ToolbarAreaUIElement toolbarsArea = this.ControlUIElement.GetDescendant(typeof(ToolbarAreaUIElement)) as ToolbarAreaUIElement;

            if (toolbarsArea != null)
            {
                toolbarsArea.DirtyChildElements(invalidate);
            }
        }

        internal Microsoft.Ink.WordList GetAlphaWordList(AlphaChar alphaDisplayChar)
        {
            if (this.alphaWordList == null)
            {
                this.alphaWordList = new Microsoft.Ink.WordList();

                // Only the 256 code points 0 to 255 are tested. The list is built on the first
                // call and then reused, so a later argument is ignored.
                for (int i = 0; i < 256; i++ )
                {
                    if (alphaDisplayChar.MatchChar((char)i))
                        this.alphaWordList.Add(new string((char)i, 1));
                }
            }
            return this.alphaWordList;
        }

        internal Microsoft.Ink.WordList GetAlphaNumericWordList(AlphaNumericChar alphaNumericDisplayChar)
        {
            if(this.alphaNumericWordList == null)
            {
                this.alphaNumericWordList = new Microsoft.Ink.WordList();

                // Built once, like the alpha list, from code points 0 to 255. Once the list
                // exists, later arguments are ignored.
                for(int i = 0; i < 256; i++)
                {
                    if(alphaNumericDisplayChar.MatchChar((char)i))
                        this.alphaNumericWordList.Add(new string((char)i,1));
                }
            }

            return this.alphaNumericWordList;
        }

        internal System.Drawing.Image GetCancelImage()
        {
            // Each Get*Image helper returns the cached icon for its slot, or null if the resource
            // could not be found.
            return this.GetCachedBitmap(CachedBitmapIndex.Cancel);
        }

        internal System.Drawing.Image GetCommitImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Commit);
        }

        internal System.Drawing.Image GetCopyImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Copy);
        }

        internal System.Drawing.Image GetCorrectionImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Correction);
        }

        internal System.Drawing.Image GetCorrectionDeleteImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.CorrectionDelete);
        }

        internal System.Drawing.Image GetCutImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Cut);
        }

        internal System.Drawing.Image GetEnterImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Enter);
        }

        internal AccessibleObject GetFocusedAccessibleObject()
        {
            // The caret position, SelStart, picks the cell.
            int accessibleCharacterIndex = GetFocusedAccessibleCharacterIndex();
            System.Type type;
            // Reads the editingMode field, so the cell type follows the current editing mode.
            if (editingMode == EditingMode.FreeForm)
            {
                type = typeof(CharacterCellUIElement);
            }
            else
            {
                type = typeof(MaskCharacterCellUIElement);
            }
            // The focused object is the character cell at the caret index. It is a
            // CharacterCellUIElement or a MaskCharacterCellUIElement depending on the editing
            // mode.
            UIElement clientElement = this.UIElement.GetDescendant(type, accessibleCharacterIndex);
            // This goes through the UIElement property, which returns the control element field,
            // so the element tree must already exist when this is called.
            if ((clientElement != null) && clientElement.IsAccessibleElement)
            {
                return clientElement.AccessibilityInstance;
            }
            return null;
        }

        internal int GetFocusedAccessibleCharacterIndex()
        {
            return this.TextEditorBase.SelStart;
        }

        internal System.Drawing.Image GetInkImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Ink);
        }

        internal System.Drawing.Image GetKeyboardImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Keyboard);
        }

        internal System.Drawing.Image GetLeftArrowImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.LeftArrow);
        }

        internal Microsoft.Ink.WordList GetNumericWordList(DigitChar digitChar)
        {
            if (numericWordList == null)
            {
                // Built once, like the other lists. The three extra characters are added only on
                // that first build.
                this.numericWordList = new Microsoft.Ink.WordList();

                for(int i = 0; i < 256; i++)
                {
                    if(digitChar.MatchChar((char)i))
                        this.numericWordList.Add(new string((char)i,1));
                }
                // Sign and decimal-point characters are allowed alongside the matched digits.
                this.numericWordList.Add("+");
                this.numericWordList.Add("-");
                this.numericWordList.Add(".");
            }
            return this.numericWordList;
        }

        internal System.Drawing.Image GetPasteImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Paste);
        }

        internal System.Drawing.Image GetRedoImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Redo);
        }

        internal System.Drawing.Image GetRightArrowImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.RightArrow);
        }

        internal System.Drawing.Image GetUndoImage()
        {
            return this.GetCachedBitmap(CachedBitmapIndex.Undo);
        }

        /// <summary>
        /// Translates a rectangle in InkSpace to a system-defined rectangle or pixel-based representation
        /// </summary>
        /// <param name="inkSpaceRect"></param>
        /// <returns></returns>
        internal System.Drawing.Rectangle InkSpaceRectToPixelRect(System.Drawing.Rectangle inkSpaceRect)
        {
            // Width and Height go through the same point conversion as the origin. They are
            // treated as a far point and not as lengths, so an offset between the two spaces is
            // applied to the size as well.
            Point pPoint = new Point(inkSpaceRect.X, inkSpaceRect.Y);
            Point pPoint2 = new Point(inkSpaceRect.Width, inkSpaceRect.Height);

            // The cached Graphics is needed for the renderer's DPI. It must be released on every
            // path, so nothing between the get and the release should throw.
            Graphics graphics = DrawUtility.GetCachedGraphics(this);
            this.InkCollector.Renderer.InkSpaceToPixel(graphics, ref pPoint);
            this.InkCollector.Renderer.InkSpaceToPixel(graphics, ref pPoint2);
            DrawUtility.ReleaseCachedGraphics(graphics);

            return new System.Drawing.Rectangle(pPoint, new System.Drawing.Size(pPoint2.X, pPoint2.Y));
        }

        internal bool IsDoubleCharacterKey(Keys key)
        {
            // Digit keys and OEM punctuation keys. IsKeyShifted treats these with the Shift-only
            // rule.
            switch (key)
            {
                case Keys.D1:
                case Keys.D2:
                case Keys.D3:
                case Keys.D4:
                case Keys.D5:
                case Keys.D6:
                case Keys.D7:
                case Keys.D8:
                case Keys.D9:
                case Keys.D0:
                case Keys.OemSemicolon:
                case Keys.Oemplus:
                case Keys.Oemcomma:
                case Keys.OemMinus:
                case Keys.OemPeriod:
                case Keys.Oemtilde:
                case Keys.OemOpenBrackets:
                case Keys.OemPipe:
                case Keys.OemCloseBrackets:
                case Keys.OemQuotes:

                case Keys.OemBackslash:
                    return true;
                default:
                    return false;
            }
        }

        internal bool IsKeyShifted(Keys key)
        {
            // Example: with Caps Lock latched and Shift off, Keys.A counts as shifted but Keys.D1
            // does not. A key in neither list, such as Keys.Space, is never shifted.
            if (
                (IsSingleCharacterKey(key) && IsSingleCharacterKeyShifted)
                ||
                (IsDoubleCharacterKey(key) && IsDoubleCharacterKeyShifted)
                )
            {
                return true;
            }
            return false;
        }

        internal bool IsSingleCharacterKey(Keys key)
        {
            // The letter keys A to Z, whose case follows the combination of Shift and Caps Lock.
            switch (key)
            {
                case Keys.A:
                case Keys.B:
                case Keys.C:
                case Keys.D:
                case Keys.E:
                case Keys.F:
                case Keys.G:
                case Keys.H:
                case Keys.I:
                case Keys.J:
                case Keys.K:
                case Keys.L:
                case Keys.M:
                case Keys.N:
                case Keys.O:
                case Keys.P:
                case Keys.Q:
                case Keys.R:
                case Keys.S:
                case Keys.T:
                case Keys.U:
                case Keys.V:
                case Keys.W:
                case Keys.X:
                case Keys.Y:
                case Keys.Z:
                    return true;
                default:
                    return false;
            }
        }

        internal void OnMouseEnterNumberPadPopupButtonElement()
        {
            // The popup button element reports hover here, so the pad does not close while the
            // pointer rests on its button.
            this.mouseInNumberPadPopupButton = true;
            this.ManageNumberPadTimer();
        }

        internal void OnMouseLeaveNumberPadPopupButtonElement()
        {
            this.mouseInNumberPadPopupButton = false;
            this.ManageNumberPadTimer();
        }

        internal void OnMouseEnterSymbolPadPopupButtonElement()
        {
            this.mouseInSymbolPadPopupButton = true;
            this.ManageSymbolPadTimer();
        }

        internal void OnMouseLeaveSymbolPadPopupButtonElement()
        {
            this.mouseInSymbolPadPopupButton = false;
            this.ManageSymbolPadTimer();
        }

        // Translates a Point in Control Coords to a Point in InkSpace
        internal System.Drawing.Point PixelPointToInkSpacePoint(System.Drawing.Point point)
        {
            // Reading InkCollector can create the collector and the window handle. The cached
            // Graphics supplies the device context for the renderer's conversion and is released
            // right after.
            Point pPoint = new Point(point.X, point.Y);
            Graphics graphics = DrawUtility.GetCachedGraphics(this);
            this.InkCollector.Renderer.PixelToInkSpace(graphics, ref pPoint);
            DrawUtility.ReleaseCachedGraphics(graphics);
            return pPoint;
        }

        /// <summary>
        /// Translates a rectangle in PixelSpace to an inkspace-based rectangle
        /// </summary>
        /// <param name="pixelRect"></param>
        /// <returns></returns>
        internal System.Drawing.Rectangle PixelRectToInkSpaceRect(System.Drawing.Rectangle pixelRect)
        {
            // The size is converted as if it were a point, so it is scaled the same way as the
            // origin. With no offset, 282x54 pixels becomes 282x54 scaled by the renderer.
            Point pPoint = new Point(pixelRect.X, pixelRect.Y);
            Point pPoint2 = new Point(pixelRect.Width, pixelRect.Height);

            Graphics graphics = DrawUtility.GetCachedGraphics(this);
            this.InkCollector.Renderer.PixelToInkSpace(graphics, ref pPoint);
            this.InkCollector.Renderer.PixelToInkSpace(graphics, ref pPoint2);
            DrawUtility.ReleaseCachedGraphics(graphics);
            
            return new System.Drawing.Rectangle(pPoint, new System.Drawing.Size(pPoint2.X, pPoint2.Y));
        }

        internal void ProcessButtonClick(CommandButtonDescriptor commandButtonDescriptor)
        {
            // Passes Unchecked, so a modifier or Caps Lock key sent through this overload clears
            // its latch.
            this.ProcessButtonClick(commandButtonDescriptor, CheckState.Unchecked);
        }

        internal void ProcessButtonClick(CommandButtonDescriptor commandButtonDescriptor, CheckState checkState)
        {
            // Descriptors with the command role are handled by action, and all others are treated
            // as keys. After either branch, latched modifiers may be released, and the editor
            // element is repainted.
            if (commandButtonDescriptor.Role == CommandButtonRole.CommandButton)
            {
                switch (commandButtonDescriptor.Action)
                {
                    case CommandButtonAction.Undo:
                        this.TextEditorBase.Undo();
                        break;
                    case CommandButtonAction.Redo:
                        this.TextEditorBase.Redo();
                        break;
                    case CommandButtonAction.Cut:
                        this.TextEditorBase.Cut();
                        break;
                    case CommandButtonAction.Copy:
                        this.TextEditorBase.Copy();
                        break;
                    case CommandButtonAction.Paste:
                        this.TextEditorBase.Paste();
                        break;
                    case CommandButtonAction.Cancel:
                        // Cancel clears the dirty flag before notifying the host, so a handler
                        // sees IsTextDirty as false.
                        this.isTextDirty = false;
                        if(OnCancelRequestedEvent!=null)
                            this.OnCancelRequestedEvent(this, System.EventArgs.Empty);
                        break;
                    case CommandButtonAction.InkMode:
                        this.InputMode_Protected = Infragistics.Win.Ink.InputMode.Ink;
                        break;
                    case CommandButtonAction.KeyboardMode:
                        // Ink still waiting for the recognition delay is recognized now, so
                        // switching to the keyboard does not lose it.
                        if ((this.recoTimer != null) && this.recoTimer.Enabled)
                        {
                            this.recoTimer.Stop();
                            this.RecognizeText();
                        }
                        this.InputMode_Protected = Infragistics.Win.Ink.InputMode.Keyboard;
                        break;
                    case CommandButtonAction.Commit:
                        // Unlike Cancel, Commit leaves isTextDirty as it is.
                        if (OnCommitRequestedEvent != null)
                            this.OnCommitRequestedEvent(this, System.EventArgs.Empty);
                        break;
                    case CommandButtonAction.Numbers:
                        {
                            // The button rectangle is sent as the exclusion area so the pad drops
                            // below the button and does not cover it. The anchor point is the
                            // button's bottom-left corner in screen coordinates.
                            Rectangle exclusionRect = RectangleToScreen(new System.Drawing.Rectangle(UltraPenInputPanelBase.INKAREABUTTON_NUMBERS_LOCATION, UltraPenInputPanelBase.INKAREABUTTON_NUMBERS_SIZE));
                            // The anchor is the bottom-left corner of the Numbers button, (242, 27
                            // + 16 = 43) in client coordinates, converted to screen coordinates.
                            this.PopupNumberPad(exclusionRect, PointToScreen(new System.Drawing.Point(UltraPenInputPanelBase.INKAREABUTTON_NUMBERS_LOCATION.X, UltraPenInputPanelBase.INKAREABUTTON_NUMBERS_LOCATION.Y + UltraPenInputPanelBase.INKAREABUTTON_NUMBERS_SIZE.Height)));
                            break;
                        }


                    case CommandButtonAction.Symbols:
                        {
                            Rectangle exclusionRect2 = RectangleToScreen(new System.Drawing.Rectangle(UltraPenInputPanelBase.INKAREABUTTON_SYMBOLS_LOCATION, UltraPenInputPanelBase.INKAREABUTTON_SYMBOLS_SIZE));
                            this.PopupSymbolPad(exclusionRect2, PointToScreen(new System.Drawing.Point(UltraPenInputPanelBase.INKAREABUTTON_SYMBOLS_LOCATION.X, UltraPenInputPanelBase.INKAREABUTTON_SYMBOLS_LOCATION.Y + UltraPenInputPanelBase.INKAREABUTTON_SYMBOLS_SIZE.Height)));
                            break;
                        }
                }
            }
            else
            {
                switch (commandButtonDescriptor.Key)
                {
                    case Keys.Back:
                        // A selection is deleted as a whole. Otherwise, at position 0 nothing
                        // happens.
                        if (this.TextEditorBase.SelLength > 0)
                        {
                            this.TextEditorBase.SelText = "";
                            break;
                        }
                        if (this.TextEditorBase.SelStart > 0)
                        {
                            // In masked mode some positions are literals, so backspace removes the
                            // nearest editable character before the caret. If there is none (-1),
                            // nothing changes.
                            int previousEditableCharIndex = this.TextEditorBase.GetPreviousEditableCharacterIndex(this.TextEditorBase.SelStart);
                            if (previousEditableCharIndex == -1)
                            break;

                            this.TextEditorBase.RemoveCharacterAt(previousEditableCharIndex);
                        }
                        break;

                    case Keys.Tab:
                        break;

                    case Keys.Enter:
                        // Enter inserts a carriage return and line feed pair, two characters.
                        this.TextEditorBase.ApplyNewText("\r\n");
                        break;

                    case Keys.Space:
                        this.TextEditorBase.ApplyNewText(" ");
                        break;

                    case Keys.Delete:
                        // Delete removes the selection, or else the character at the caret.
                        // SelStart is not negative for a normal caret, so the second branch runs,
                        // and what happens at the end of the text is left to RemoveCharacterAt.
                        if (this.TextEditorBase.SelLength > 0)
                        {
                            this.TextEditorBase.SelText = "";
                            break;
                        }
                        if (this.TextEditorBase.SelStart >= 0)
                        {
                            this.TextEditorBase.RemoveCharacterAt(this.TextEditorBase.SelStart);
                        }
                        break;

                    case Keys.Left:
                        // With a selection, Left only collapses it and keeps SelStart. Otherwise
                        // the caret moves one place left, and any clamping at 0 is left to the
                        // SelStart setter.
                        if (this.TextEditorBase.SelLength > 0)
                        {
                            this.TextEditorBase.SelLength = 0;
                            break;
                        }
                        this.TextEditorBase.SelStart -= 1;
                        break;

                    case Keys.Right:
                        if (this.TextEditorBase.SelLength > 0)
                        {
                            // With a selection, the caret moves to its end. For example, SelStart
                            // 2 and SelLength 3 leave the caret at 5.
                            this.TextEditorBase.SelStart += this.TextEditorBase.SelLength;
                            this.TextEditorBase.SelLength = 0;
                            break;
                        }
                        this.TextEditorBase.SelStart += 1;
                        break;
                    case Keys.Home:
                        this.TextEditorBase.SelStart = 0;
                        this.TextEditorBase.SelLength = 0;
                        this.TextEditorBase.EnsureInsertionPointInView();
                        break;

                    case Keys.End:
                        // End puts the caret after the last character, at Text.Length. Home and
                        // End both scroll the caret into view.
                        this.TextEditorBase.SelStart = this.TextEditorBase.Text.Length;
                        this.TextEditorBase.SelLength = 0;
                        this.TextEditorBase.EnsureInsertionPointInView();
                        break;

                    case Keys.Escape:
                        // Escape collapses the selection and keeps the caret at SelStart.
                        this.TextEditorBase.SelLength = 0;
                        break;

                    // Keys.Capital and Keys.CapsLock are the same enum value, so this key is also
                    // exempt from the one-shot modifier release below.
                    case Keys.Capital:
                        // Caps lock follows the on-screen toggle's check state. IsCapsLockOn also
                        // returns true when the physical caps lock is on.
                        this.isCapsLockOn = (checkState == CheckState.Checked);
                        this.DirtyKeyboardAreaElement(true);
                        break;

                    case Keys.A:
                    case Keys.B:
                    case Keys.C:
                    case Keys.D:
                    case Keys.E:
                    case Keys.F:
                    case Keys.G:
                    case Keys.H:
                    case Keys.I:
                    case Keys.J:
                    case Keys.K:
                    case Keys.L:
                    case Keys.M:
                    case Keys.N:
                    case Keys.O:
                    case Keys.P:
                    case Keys.Q:
                    case Keys.R:
                    case Keys.S:
                    case Keys.T:
                    case Keys.U:
                    case Keys.V:
                    case Keys.W:
                    case Keys.X:
                    case Keys.Y:
                    case Keys.Z:
                        // Example: Shift latched and Caps Lock off gives TextShifted. With both
                        // on, the letter is unshifted.
                        if (this.IsSingleCharacterKeyShifted)
                        {
                            this.TextEditorBase.ApplyNewText(commandButtonDescriptor.TextShifted);
                        }
                        else
                        {
                            this.TextEditorBase.ApplyNewText(commandButtonDescriptor.TextUnshifted);
                        }
                        break;

                    case Keys.OemBackslash:
                    case Keys.D0:
                    case Keys.D1:
                    case Keys.D2:
                    case Keys.D3:
                    case Keys.D4:
                    case Keys.D5:
                    case Keys.D6:
                    case Keys.D7:
                    case Keys.D8:
                    case Keys.D9:
                    case Keys.Oemtilde:
                    case Keys.OemOpenBrackets:
                    case Keys.OemSemicolon:
                    case Keys.Oemplus:
                    case Keys.Oemcomma:
                    case Keys.OemMinus:
                    case Keys.OemPeriod:
                    case Keys.OemPipe:
                    case Keys.OemCloseBrackets:
                    case Keys.OemQuotes:
                        // Digits and punctuation take TextShifted only when Shift is on. Caps Lock
                        // has no effect on them.
                        if (this.IsDoubleCharacterKeyShifted)
                        {
                            this.TextEditorBase.ApplyNewText(commandButtonDescriptor.TextShifted);
                        }
                        else
                        {
                            this.TextEditorBase.ApplyNewText(commandButtonDescriptor.TextUnshifted);
                        }
                        break;

                    case Keys.Alt:
                        // The latch follows the button's check state, and the keyboard area is
                        // repainted to show the new state.
                        this.isAltKeyPressed = (checkState == CheckState.Checked);
                        this.DirtyKeyboardAreaElement(true);
                        break;

                    case Keys.LShiftKey:
                    case Keys.RShiftKey:
                    case Keys.Shift:
                        // All three shift key codes latch the same flag.
                        this.isShiftKeyPressed = (checkState == CheckState.Checked);
                        this.DirtyKeyboardAreaElement(true);
                        break;

                    case Keys.ControlKey:
                    case Keys.Control:
                        this.isCtrlKeyPressed = (checkState == CheckState.Checked);
                        this.DirtyKeyboardAreaElement(true);
                        break;
                }
            }

            // One-shot modifiers: after any other key, latched Shift, Ctrl and Alt are released. A
            // modifier held on the physical keyboard also matches this test, because the
            // Is*Pressed properties include Control.ModifierKeys.
            if ((this.IsAltKeyPressed || this.IsCtrlKeyPressed || this.IsShiftKeyPressed) && commandButtonDescriptor.Key != Keys.CapsLock && commandButtonDescriptor.Key != Keys.ControlKey && commandButtonDescriptor.Key != Keys.Alt && commandButtonDescriptor.Key != Keys.Shift)
            {
                this.isAltKeyPressed = false;
                this.isCtrlKeyPressed = false;
                this.isShiftKeyPressed = false;
                this.DirtyKeyboardAreaElement(true);
            }
            
            // The editor element is repainted after every click, even when nothing changed.
            this.DirtyTextEditorElement(true);
        }

        private void OnGestureInkCollectorGesture(object sender, InkCollectorGestureEventArgs e)
        {
            // Only the top-ranked gesture is acted on. Gestures the collector reports that are not
            // in the switch do nothing.
            ApplicationGesture idOfGestureRecognized = e.Gestures[0].Id;
            // Cut, Copy, Paste, Undo and Redo each have two gestures, all enabled in
            // GestureInkCollector. Back and Enter have one gesture each, and Space has two.
            switch (idOfGestureRecognized)
            {
                case ApplicationGesture.Curlicue://Cut
                case ApplicationGesture.DownLeftLong:
                    this.TextEditorBase.Cut();
                    break;

                case ApplicationGesture.DoubleCurlicue://Copy
                case ApplicationGesture.DownRightLong:
                    this.TextEditorBase.Copy();
                    break;

                case ApplicationGesture.DoubleCircle://Paste
                case ApplicationGesture.ChevronUp:
                    this.TextEditorBase.Paste();
                    break;

                case ApplicationGesture.SemiCircleLeft://Undo
                case ApplicationGesture.UpLeftLong:
                    this.TextEditorBase.Undo();
                    break;

                case ApplicationGesture.SemiCircleRight://Redo
                case ApplicationGesture.UpRightLong:
                    this.TextEditorBase.Redo();
                    break;

                case ApplicationGesture.Left://Back
                    if (this.TextEditorBase.SelLength > 0)
                    {
                        this.TextEditorBase.SelText = "";
                    }
                    else if (this.TextEditorBase.SelStart > 0)
                    {
                        // Unlike the backspace button, this removes the character at SelStart - 1
                        // directly and does not skip non-editable mask positions.
                        this.TextEditorBase.RemoveCharacterAt(this.TextEditorBase.SelStart - 1);
                    }
                    break;

                case ApplicationGesture.DownLeft://Enter
                    // Same as the Enter key: a carriage return and line feed.
                    this.TextEditorBase.ApplyNewText("\r\n");
                    break;

                case ApplicationGesture.Right://Space
                case ApplicationGesture.DownRight:
                    this.TextEditorBase.ApplyNewText(" ");
                    break;
            }
        }

        private void OnGestureInkCollectorStroke(object sender, InkCollectorStrokeEventArgs e)
        {
            // Don't accumulate the ink, just dump it as it's no longer useful
            e.Cancel = true;
        }

        private void OnNumberPadMouseEnter(object sender, EventArgs e)
        {
            this.mouseInNumberPadPopup = true;
            this.ManageNumberPadTimer();
        }

        private void OnNumberPadMouseLeave(object sender, EventArgs e)
        {
            this.mouseInNumberPadPopup = false;
            this.ManageNumberPadTimer();
        }

        private void OnSymbolPadMouseEnter(object sender, EventArgs e)
        {
            this.mouseInSymbolPadPopup = true;
            this.ManageSymbolPadTimer();
        }

        private void OnSymbolPadMouseLeave(object sender, EventArgs e)
        {
            this.mouseInSymbolPadPopup = false;
            this.ManageSymbolPadTimer();
        }

        private void OnInkCollectorCursorDown(object sender, InkCollectorCursorDownEventArgs e)
        {
            // Putting the pen down cancels a pending recognition so the new stroke joins the same
            // batch.
            this.RecoTimer.Stop();
        }

        private void OnInkCollectorCursorOutOfRange(object sender, InkCollectorCursorOutOfRangeEventArgs e)
        {
            // The state changes only on transitions, so the repaint happens once per change rather
            // than for every packet or stroke.
            if (this.cursorInRangeOfInkCollector)
            {
                this.cursorInRangeOfInkCollector = false;
                this.DirtyInkCollectorElement(true);
            }
        }

        private void OnInkCollectorNewInAirPackets(object sender, InkCollectorNewInAirPacketsEventArgs e)
        {
            if (!this.cursorInRangeOfInkCollector)
            {
                this.cursorInRangeOfInkCollector = true;
                this.DirtyInkCollectorElement(true);
            }
        }

        private void OnInkCollectorStroke(object sender, InkCollectorStrokeEventArgs e)
        {
            // A stroke also shows that the pen is in range, in case no in-air packets arrived
            // first.
            if (!this.cursorInRangeOfInkCollector)
            {
                this.cursorInRangeOfInkCollector = true;
                this.DirtyInkCollectorElement(true);
            }
            // The interval is read again on every stroke, so a change to TextRecognitionDelay
            // takes effect on the next stroke. Start resets the countdown, which means recognition
            // runs only after a pause of that length.
            this.RecoTimer.Interval = TextRecognitionDelay_Protected;
            this.RecoTimer.Start();
        }

        private void OnNumberPadCloseup(object sender, EventArgs e)
        {
            // The timer is stopped here because the pad may close for reasons other than the
            // timer.
            this.isNumberPadPoppedUp = false;
            this.NumberPadTimer.Stop();

            // The deferred popup is replayed only when both the saved rectangle and the saved
            // location are non-empty. A pad anchored at screen origin (0,0) would therefore not
            // reopen.
            if (this.deferSymbolPadPopupUntilNumberPadClose && this.deferredSymbolPadPopupExclusionRect != System.Drawing.Rectangle.Empty && this.deferredSymbolPadPopupLocation != System.Drawing.Point.Empty)
            {
                this.PopupSymbolPad(this.deferredSymbolPadPopupExclusionRect, this.deferredSymbolPadPopupLocation);
            }
            // The deferral state is cleared after the replay attempt, whatever the outcome, so a
            // stale request cannot fire on a later close.
            this.deferSymbolPadPopupUntilNumberPadClose = false;
            this.deferredSymbolPadPopupExclusionRect = System.Drawing.Rectangle.Empty;
            this.deferredSymbolPadPopupLocation = System.Drawing.Point.Empty;
        }

        private void OnNumberPadTimerTick(object sender, EventArgs e)
        {
            // Stopping first prevents a second tick. The close-up callback registered in
            // PopupNumberPad clears the popped-up state.
            this.NumberPadTimer.Stop();
            DropDownManager.CloseDropDown(this);
        }

        private void OnRecoTimerTick(object sender, EventArgs e)
        {
            // RecognizeText stops the timer itself, so one tick leads to one recognition pass.
            this.RecognizeText();
        }

        private void OnSymbolButtonClick(object sender, UltraSymbolPad.SymbolButtonClickEventArgs e)
        {
            // Both pads share this handler. The button's text goes through ApplyNewText, like
            // on-screen key input.
            this.TextEditorBase.ApplyNewText(e.SymbolText);
        }

        private void OnSymbolPadCloseup(object sender, EventArgs e)
        {
            // The same close-up sequence as OnNumberPadCloseup, replaying a saved number pad
            // request instead.
            this.isSymbolPadPoppedUp = false;
            this.SymbolPadTimer.Stop();

            if (this.deferNumberPadPopupUntilSymbolPadClose && this.deferredNumberPadPopupExclusionRect != System.Drawing.Rectangle.Empty && this.deferredNumberPadPopupLocation != System.Drawing.Point.Empty)
            {
                this.PopupNumberPad(this.deferredNumberPadPopupExclusionRect, this.deferredNumberPadPopupLocation);
            }
            this.deferNumberPadPopupUntilSymbolPadClose = false;
            this.deferredNumberPadPopupExclusionRect = System.Drawing.Rectangle.Empty;
            this.deferredNumberPadPopupLocation = System.Drawing.Point.Empty;
        }

        private void OnSymbolPadTimerTick(object sender, EventArgs e)
        {
            this.SymbolPadTimer.Stop();
            DropDownManager.CloseDropDown(this);
        }

        private void OnTextChanged(object sender, EventArgs e)
        {
            // The system button area is repainted as well. The flag is set on every editor text
            // change, whatever its source: recognition, keys, pads or gestures.
            this.DirtyTextEditorElement(true);
            this.DirtySystemButtonAreaElement(true);
            this.isTextDirty = true;
            // Skipped before the handle exists, because the focus notification is sent for this
            // control's window.
            if (this.IsHandleCreated)
            {
                this.AccessibilityNotifyClients(AccessibleEvents.Focus, GetFocusedAccessibleObjectIndex());
            }
        }

        private void OnTextScrollPositionChanged(object sender, EventArgs e)
        {
            // Scrolling changes which cells are shown, so the focus event is raised again.
            this.DirtyTextEditorElement(true);

            if (this.IsHandleCreated)
            {
                this.AccessibilityNotifyClients(AccessibleEvents.Focus, GetFocusedAccessibleObjectIndex());
            }
        }

        private void OnTextSelectionChanged(object sender, EventArgs e)
        {
            this.DirtyTextEditorElement(true);
            // The toolbar area is repainted along with the editor on each selection change.
            this.DirtyToolbarAreaElement(true);

            if (this.IsHandleCreated)
            {
                this.AccessibilityNotifyClients(AccessibleEvents.Focus, GetFocusedAccessibleObjectIndex());
            }
        }

        internal event System.EventHandler OnCancelRequested
        {
            add
            {
                // Internal events with explicit accessors that store into the private delegates
                // ProcessButtonClick raises.
                this.OnCancelRequestedEvent += value;
            }
            remove
            {
                this.OnCancelRequestedEvent -= value;
            }
        }

        internal event System.EventHandler OnCommitRequested
        {
            add
            {
                this.OnCommitRequestedEvent += value;
            }
            remove
            {
                this.OnCommitRequestedEvent -= value;
            }
        }

        #region IImageListProvider

        ImageList IImageListProvider.ImageList
        {
            get
            {
                // No image list is provided. Icons come from the embedded resources in
                // GetCachedBitmap.
                return null;
            }
        }
        #endregion

        #region ISelectionManager

        /// <summary>
        /// Trace: a character cell while idle moves the caret, sets the flag and returns false. Any
        /// other item while idle sets the flag and returns true. Any item during a selection
        /// returns false at once.
        /// </summary>
        bool ISelectionManager.ActivateItem(Infragistics.Shared.ISelectableItem item)
        {
            // this is to prevent recursive call
            if (this.selectionInProgress == false)
            {
                // Clicking a character cell only moves the caret there. It returns false to skip
                // default activation and sets the flag so that re-entrant calls return early until
                // mouse-up.
                CharacterCellUIElement cell = item as CharacterCellUIElement;
                if (cell != null)
                {
                    this.TextEditorBase.SelStart = cell.CharacterIndex;
                    this.TextEditorBase.SelLength = 0;
                    this.selectionInProgress = true;
                    return false;
                }
            }
            else
            {
                return false;
            }
            this.selectionInProgress = true;
            return true;
        }

        void ISelectionManager.ClearInitialSelection()
        {
        }

        void ISelectionManager.DoDragScrollHorizontal(int timerInterval)
        {
            // The cursor's screen position is converted to client coordinates, because this timer
            // callback has no mouse message to read.
            System.Drawing.Point mouseLoc = this.PointToClient(
                System.Windows.Forms.Cursor.Position);

            TextEditorUIElement textEditorElement = this.ControlUIElement.GetDescendant(typeof(TextEditorUIElement)) as TextEditorUIElement;
            if (textEditorElement != null)
            {
                // Scrolls left when the mouse is within the first character width of the editor,
                // and right otherwise.
                if (mouseLoc.X < textEditorElement.Rect.Left + this.TextEditorBase.CharacterSize.Width)
                {
                    // ScrollPosition moves by one character per timer tick. The 50 ms interval
                    // comes from DoesDragNeedScrollHorizontal.
                    this.TextEditorBase.ScrollPosition -= 1;
                }
                else
                {
                    this.TextEditorBase.ScrollPosition += 1;
                }
            }
        }

        void ISelectionManager.DoDragScrollVertical(int timerInterval)
        {
            // Not supported
            return;
        }

        bool ISelectionManager.DoesDragNeedScrollHorizontal(System.Drawing.Point MouseLoc, ref int nTimerInterval)
        {
            // Without a pivot no drag selection is under way, so no scrolling is requested.
            if (this.pivotCharacterIndex > -1)
            {
                TextCharacterAreaUIElement textCharacterArea = this.ControlUIElement.GetDescendant(typeof(TextCharacterAreaUIElement)) as TextCharacterAreaUIElement;
                TextEditorUIElement textEditorElement = this.ControlUIElement.GetDescendant(typeof(TextEditorUIElement)) as TextEditorUIElement;

                if (textCharacterArea != null && textEditorElement != null)
                {
                    System.Drawing.Rectangle rFirstCell = textEditorElement.Rect;
                    // Example: an editor rectangle starting at x 4 with 10-pixel characters gives
                    // a first cell from x 4 to 14.
                    rFirstCell.Width = this.TextEditorBase.CharacterSize.Width;
                    rFirstCell.Y = textCharacterArea.Rect.Y;
                    rFirstCell.Height = textCharacterArea.Rect.Height;

                    // The last cell is the final character width of the editor rectangle.
                    // Scrolling left needs a non-zero ScrollPosition, and scrolling right needs
                    // the last visible character to lie before the last character of the text, so
                    // neither direction fires at its limit.
                    System.Drawing.Rectangle rLastCell = textEditorElement.Rect;
                    rLastCell.X = rLastCell.Right - this.TextEditorBase.CharacterSize.Width;
                    rLastCell.Width = this.TextEditorBase.CharacterSize.Width;
                    rFirstCell.Y = textCharacterArea.Rect.Y;
                    rFirstCell.Height = textCharacterArea.Rect.Height;

                    //If mouse is within first editable character area, get previous items
                    //If mouse is within last character area, go to next items
                    if ((MouseLoc.X < rFirstCell.Right && this.TextEditorBase.ScrollPosition != 0) ||
                        (MouseLoc.X > rLastCell.Left && this.TextEditor.LastVisibleCharacterPosition != this.TextEditor.Text.Length - 1))
                    {
                        // Drag-scrolling happens only during a selection drag (pivot set) at the
                        // scrollable edges, repeating every 50 ms.
                        nTimerInterval = 50;
                        return true;
                    }
                }
            }
            return false;
        }

        bool ISelectionManager.DoesDragNeedScrollVertical(System.Drawing.Point MouseLoc, ref int nTimerInterval)
        {
            return false;
        }

        void ISelectionManager.EnterSnakingMode(Infragistics.Shared.ISelectableItem item)
        {
        }

        Control ISelectionManager.GetControl()
        {
            return this;
        }

        Infragistics.Shared.ISelectableItem ISelectionManager.GetPivotItem(Infragistics.Shared.ISelectableItem item)
        {
            // No pivot means no pivot item.
            if (this.pivotCharacterIndex < 0)
            {
                return null;
            }
            TextCharacterAreaUIElement textCharacterArea = this.ControlUIElement.GetDescendant(typeof(TextCharacterAreaUIElement)) as TextCharacterAreaUIElement;
            if (textCharacterArea != null)
            {
                // Only the text character area's cells are searched, matching on CharacterIndex.
                foreach (CharacterCellUIElement characterCell in textCharacterArea.ChildElements)
                {
                    if ((characterCell != null) && (characterCell.CharacterIndex == this.pivotCharacterIndex))
                    {
                        return characterCell;
                    }
                }
            }
            return null;
        }

        ISelectionStrategy ISelectionManager.GetSelectionStrategy(Infragistics.Shared.ISelectableItem item)
        {
            // Returning no strategy turns selection off in design mode. At run time a contiguous
            // strategy is used.
            if (this.DesignMode)
            {
                return null;
            }
            return new SelectionStrategyContiguous(this);
        }

        bool ISelectionManager.IsItemSelectableWithCurrentSelection(Infragistics.Shared.ISelectableItem item)
        {
            return true;
        }

        bool ISelectionManager.IsMaxSelectedItemsExceeded(Infragistics.Shared.ISelectableItem item)
        {
            return false;
        }

        Infragistics.Shared.ISelectableItem ISelectionManager.ItemNearestPoint(System.Drawing.Point point, Infragistics.Shared.ISelectableItem lastItem)
        {
            TextCharacterAreaUIElement textCharacterArea = this.ControlUIElement.GetDescendant(typeof(TextCharacterAreaUIElement)) as TextCharacterAreaUIElement;

            if (textCharacterArea != null)
            {
                for (int i = 0; i < textCharacterArea.ChildElements.Count; i++)
                {
                    CharacterCellUIElement characterCell = textCharacterArea.ChildElements[i] as CharacterCellUIElement;
                    if (characterCell != null)
                    {
                        if (this.pivotCharacterIndex == characterCell.CharacterIndex)
                        {
                            // Example: a pivot cell at x 40 that is 10 wide has its midpoint at
                            // 45. With the caret at the pivot, a point at 47 selects that
                            // character. Once it is selected, a point at 42 clears it. Both cases
                            // return null to report no item.
                            int cellMidPoint = characterCell.Rect.X + characterCell.Rect.Width/2;
                            if ((this.TextEditorBase.SelStart == characterCell.CharacterIndex) && (this.TextEditorBase.SelLength == 0))
                            {
                                // Dragging over the right half of the pivot cell selects it;
                                // moving back to its left half collapses the selection to a caret
                                // again.
                                if ((point.X >= cellMidPoint) && (point.X <= characterCell.Rect.Right))
                                {
                                    this.TextEditorBase.SelectCharacter(characterCell.CharacterIndex);
                                    return null;
                                }
                            }
                            if ((this.TextEditorBase.SelStart == characterCell.CharacterIndex) && (this.TextEditorBase.SelLength == 1))
                            {
                                if ((point.X >= characterCell.Rect.X) && (point.X < cellMidPoint))
                                {
                                    this.TextEditorBase.SelLength = 0;
                                    return null;
                                }
                            }
                        }
                        // Otherwise the cell under the point is returned, and a point beyond the
                        // last cell maps to that last cell.
                        if ((point.X >= characterCell.Rect.X) && (point.X <= characterCell.Rect.Right))
                        {
                            return characterCell;
                        }
                        else if ((i == textCharacterArea.ChildElements.Count - 1) && (point.X >= characterCell.Rect.X))	// handles last char seln
                        {
                            return characterCell;
                        }
                    }
                }
            }
            return null;
        }

        void ISelectionManager.OnDragEnd(bool cancelled)
        {
        }

        void ISelectionManager.OnDragMove(ref MouseMessageInfo msginfo)
        {
        }

        bool ISelectionManager.OnDragStart(Infragistics.Shared.ISelectableItem item, System.Drawing.Point mousePosition)
        {
            return true;
        }

        void ISelectionManager.OnMouseUp(ref MouseMessageInfo msginfo)
        {
            this.selectionInProgress = false;
        }

        bool ISelectionManager.SelectItem(Infragistics.Shared.ISelectableItem item, bool clearExistingSelection)
        {
            // Marks a selection as running, so ActivateItem ignores re-entrant calls until
            // mouse-up.
            this.selectionInProgress = true;
            return true;
        }

        bool ISelectionManager.SelectRange(Infragistics.Shared.ISelectableItem item, bool clearExistingSelection)
        {
            if (this.pivotCharacterIndex < 0)
            {
                // garbage data
                return true;
            }
            CharacterCellUIElement cell = item as CharacterCellUIElement;
            // Returns false when the editor accepted the range, to skip default range processing.
            if ((cell != null) && this.TextEditorBase.SelectCharacterRange(this.pivotCharacterIndex, cell.CharacterIndex))
            {
                return false;
            }
            return true;
        }

        void ISelectionManager.SetInitialSelection(Infragistics.Shared.ISelectableItem item)
        {
        }

        void ISelectionManager.SetPivotItem(Infragistics.Shared.ISelectableItem item, bool IsRangeSelect)
        {
            CharacterCellUIElement cell = item as CharacterCellUIElement;

            if (cell != null)
            {
                // The pivot is stored as the cell's index, not the element, so GetPivotItem can
                // find the cell again after the cells are rebuilt.
                this.pivotCharacterIndex = cell.CharacterIndex;
                return;
            }
            // Pressing anywhere other than a character cell clears the pivot, which turns off
            // range selection and drag scrolling.
            this.pivotCharacterIndex = -1;
        }

        void ISelectionManager.TranslateItem(ref Infragistics.Shared.ISelectableItem item)
        {
            // Not supported
        }

        bool ISelectionManager.UnselectItem(Infragistics.Shared.ISelectableItem item, bool clearExistingSelection)
        {
            // Unselecting collapses the editor selection to the caret.
            this.TextEditorBase.SelLength = 0;
            return false; // return false to cancel default processing
        }

        bool ISelectionManager.UnselectRange(Infragistics.Shared.ISelectableItem item, bool clearExistingSelection)
        {
            this.TextEditorBase.SelLength = 0;
            return false; // return false to cancel default processing
        }

        #endregion

        #region IToolTipItem

        ToolTipInfo IToolTipItem.GetToolTipInfo(System.Drawing.Point mousePosition, Infragistics.Win.UIElement element, Infragistics.Win.UIElement previousToolTipElement, ToolTipInfo toolTipInfoDefault)
        {
            // The default info passed in is changed in place and returned. Elements of other types
            // keep the default text.
            if (element is SystemButtonUIElement)
            {
                SystemButtonUIElement buttonElement = element as SystemButtonUIElement;
                if (buttonElement != null)
                {
                    switch (buttonElement.CommandButtonDescriptor.Action)
                    {
                        case CommandButtonAction.Commit:
                            toolTipInfoDefault.ToolTipText = SR.GetString("System_CommitButton_Tooltip");
                            break;

                        case CommandButtonAction.Cancel:
                            toolTipInfoDefault.ToolTipText = SR.GetString("System_CancelButton_Tooltip");
                            break;
                    }
                }

            }
            // A system button is tested again here. If it also derives from
            // CommandButtonUIElement, this block can overwrite the tooltip only for the listed
            // actions.
            if (element is CommandButtonUIElement)
            {
                CommandButtonUIElement buttonElement = element as CommandButtonUIElement;
                if (buttonElement != null)
                {
                    switch (buttonElement.CommandButtonDescriptor.Action)
                    {
                        case CommandButtonAction.Undo:
                            toolTipInfoDefault.ToolTipText = SR.GetString("UndoButton_Tooltip");
                            break;

                        case CommandButtonAction.Redo:
                            toolTipInfoDefault.ToolTipText = SR.GetString("RedoButton_Tooltip");
                            break;

                        case CommandButtonAction.Cut:
                            toolTipInfoDefault.ToolTipText = SR.GetString("CutButton_Tooltip");
                            break;

                        case CommandButtonAction.Copy:
                            toolTipInfoDefault.ToolTipText = SR.GetString("CopyButton_Tooltip");
                            break;

                        case CommandButtonAction.Paste:
                            toolTipInfoDefault.ToolTipText = SR.GetString("PasteButton_Tooltip");
                            break;

                        case CommandButtonAction.InkMode:
                            toolTipInfoDefault.ToolTipText = SR.GetString("InkModeButton_Tooltip");
                            break;

                        case CommandButtonAction.KeyboardMode:
                            toolTipInfoDefault.ToolTipText = SR.GetString("KeyboardModeButton_Tooltip");
                            break;
                    }
                }

            }
            if (element is CorrectionButtonUIElement)
            {
                // Correction buttons and inner mask character cells get fixed localized tooltips.
                toolTipInfoDefault.ToolTipText = SR.GetString("CorrectionButton_Tooltip");
            }
            if (element is MaskCharacterCellInnerUIElement)
            {
                toolTipInfoDefault.ToolTipText = SR.GetString("MaskCharacterCell_Tooltip");
            }
            return toolTipInfoDefault;
        }

        #endregion IToolTipItem
    }
}
