/*
 * Declares the COM dispatch interfaces through which the VB IDE reports events to a listener, plus
 * a delegate for each event method and two enums of fixed numeric codes. Each interface is an
 * IDispatch-only contract: the event source calls by dispatch id, so the DispId on each method,
 * not its position or name, decides which method receives a call. Each delegate copies one event
 * method's parameter list and marshalling attributes, so a handler of that delegate type has the
 * same shape as the interface method. Object parameters cross as COM interface pointers and
 * strings as BSTRs.
 */
namespace VBIDE
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Has the same parameter list as ItemRemoved on _dispReferences_Events below.
    /// ComVisible(false) keeps this delegate out of what COM clients can see; it exists only for
    /// managed code.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispReferencesEvents_ItemRemovedEventHandler([MarshalAs(UnmanagedType.Interface), In] Reference Reference);

    /// <summary>
    /// An event interface implemented by objects that test for References added to VBProject or removed from the collection.
    /// </summary>
    [ComImport]
    [DefaultMember("ItemAdded")]
    [Guid("0002E19A-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden)]
    public interface _dispReferences_Events
    {
        /// <summary>
        /// DispId 0 is the dispatch id COM treats as an object's default member, which is why
        /// DefaultMember names ItemAdded on this interface. Here numbering starts at 0, while the
        /// other interfaces in this file start at 1, so the two must not be aligned with each
        /// other.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(0)]
        void ItemAdded([MarshalAs(UnmanagedType.Interface)] Reference Reference);
        /// <summary>
        /// Called with dispatch id 1. Renumbering it would send removal notifications to the wrong
        /// method or to none.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void ItemRemoved([MarshalAs(UnmanagedType.Interface)] Reference Reference);
    }

    /// <summary>
    /// Mirrors ItemAdded above, including the interface marshalling of the Reference argument.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispReferences_Events_ItemAddedEventHandler([MarshalAs(UnmanagedType.Interface)] Reference Reference);

    /// <summary>
    /// Mirrors ItemRemoved above. Unlike the delegate declared before the interface, this one
    /// carries no In attribute on its parameter.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispReferences_Events_ItemRemovedEventHandler([MarshalAs(UnmanagedType.Interface)] Reference Reference);

    /// <summary>
    /// An event interface implemented by objects which check for SelectedVBControls added to the SelectedVBControls collection or removed from the collection.
    /// </summary>
    [ComImport]
    [Guid("0002E125-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _dispSelectedVBControlsEvents
    {
        /// <summary>
        /// Each control arrives as an interface pointer marked In, so it is only passed into the
        /// handler and nothing is marshalled back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void ItemAdded([In, MarshalAs(UnmanagedType.Interface)] VBControl VBControl);
        /// <summary>
        /// Dispatch id 2 pairs with ItemAdded's 1. The source routes by these ids alone, so the two
        /// must stay distinct and unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(2)]
        void ItemRemoved([In, MarshalAs(UnmanagedType.Interface)] VBControl VBControl);
    }

    /// <summary>
    /// Same shape as ItemAdded on _dispSelectedVBControlsEvents, so a handler of this type fits
    /// that event.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispSelectedVBControlsEvents_ItemAddedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBControl VBControl);

    [ComVisible(false)]
    public delegate void _dispSelectedVBControlsEvents_ItemRemovedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBControl VBControl);

    /// <summary>
    /// Build and mode-change notifications. Only BeginCompile carries data, the project being
    /// compiled; the two mode events take no arguments.
    /// </summary>
    [ComImport]
    [Guid("CC62AD82-99EE-11D1-B6E0-00A0C90F2744")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _dispVBBuildEvents
    {
        /// <summary>
        /// Receives the VBProject as an interface pointer marked In; the handler gets it but sends
        /// nothing back through it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void BeginCompile([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject);
        /// <summary>
        /// Takes no arguments, so a handler learns only that the event fired and must fetch any
        /// further state itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(2)]
        void EnterRunMode();
        /// <summary>
        /// Dispatch ids run 1 to 3 in declaration order here. The delegates below are declared
        /// alphabetically, which is not the dispatch order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(3)]
        void EnterDesignMode();
    }

    /// <summary>
    /// Mirrors BeginCompile, so a handler receives the same VBProject interface.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispVBBuildEvents_BeginCompileEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject);

    [ComVisible(false)]
    public delegate void _dispVBBuildEvents_EnterDesignModeEventHandler();

    [ComVisible(false)]
    public delegate void _dispVBBuildEvents_EnterRunModeEventHandler();

    /// <summary>
    /// An event interface implemented by objects that test for VBComponents added to VBProject or removed from the collection.
    /// </summary>
    [ComImport]
    [Guid("0002E193-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _dispVBComponentsEvents
    {
        /// <summary>
        /// Six component events with dispatch ids 1 through 6; only ItemRenamed carries a second
        /// argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void ItemAdded([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(2)]
        void ItemRemoved([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);
        /// <summary>
        /// OldName is the name before the change and arrives as a BSTR; the new name has to be read
        /// from the VBComponent argument itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(3)]
        void ItemRenamed([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent, [In, MarshalAs(UnmanagedType.BStr)] string OldName);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(4)]
        void ItemSelected([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(5)]
        void ItemActivated([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(6)]
        void ItemReloaded([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);
    }

    /// <summary>
    /// The delegates for this interface are declared alphabetically, so their order says nothing
    /// about dispatch ids.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispVBComponentsEvents_ItemActivatedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

    [ComVisible(false)]
    public delegate void _dispVBComponentsEvents_ItemAddedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

    [ComVisible(false)]
    public delegate void _dispVBComponentsEvents_ItemReloadedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

    [ComVisible(false)]
    public delegate void _dispVBComponentsEvents_ItemRemovedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

    /// <summary>
    /// The only component delegate with two parameters; it keeps the BSTR marshalling on OldName so
    /// it matches ItemRenamed exactly.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispVBComponentsEvents_ItemRenamedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent, [In, MarshalAs(UnmanagedType.BStr)] string OldName);

    [ComVisible(false)]
    public delegate void _dispVBComponentsEvents_ItemSelectedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBComponent VBComponent);

    /// <summary>
    /// An event interface implemented by objects that control a non-DSR file.
    /// </summary>
    [ComImport]
    [Guid("0002E141-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _dispVBFileControlEvents
    {
        /// <summary>
        /// Dispatch ids here are 1–6, 8, 10 and 11, with no methods at 7 or 9. The ids must stay as
        /// written and not be closed up, since the source calls by id.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void AfterAddFile([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string FileName);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(2)]
        void AfterChangeFileName([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string NewName, [In, MarshalAs(UnmanagedType.BStr)] string OldName);
        /// <summary>
        /// WasDirty is a plain bool marked In, so it only carries information to the handler.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(3)]
        void AfterCloseFile([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string FileName, [In] bool WasDirty);
        /// <summary>
        /// Result is a 16-bit short; its meaning is not defined in this file.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(4)]
        void AfterWriteFile([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string FileName, [In] short Result);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(5)]
        void AfterRemoveFile([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string FileName);
        /// <summary>
        /// FileNames is passed by reference as an untyped Array, so the handler may replace the
        /// whole array, and the caller sees that array after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(6)]
        void BeforeLoadFile([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] ref Array FileNames);
        /// <summary>
        /// NewName is ref and marked both In and Out: the handler receives a name and may hand back
        /// a different one. CancelDefault is out, so C# requires every handler path to assign it
        /// before returning.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(8)]
        void DoGetNewFileName([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr), Out] ref string NewName, [In, MarshalAs(UnmanagedType.BStr)] string OldName, out bool CancelDefault);
        /// <summary>
        /// Unlike AfterChangeFileName, this takes an out bool Cancel, which the handler must set
        /// and which is returned to the event source.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(10)]
        void RequestChangeFileName([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string NewName, [In, MarshalAs(UnmanagedType.BStr)] string OldName, out bool Cancel);
        /// <summary>
        /// Takes no FileType argument, unlike the other file events. Cancel is an out parameter the
        /// handler has to assign before it returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(11)]
        void RequestWriteFile([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In, MarshalAs(UnmanagedType.BStr)] string FileName, out bool Cancel);
    }

    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_AfterAddFileEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string FileName);

    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_AfterChangeFileNameEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string NewName, [In, MarshalAs(UnmanagedType.BStr)] string OldName);

    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_AfterCloseFileEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string FileName, [In] bool WasDirty);

    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_AfterRemoveFileEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string FileName);

    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_AfterWriteFileEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string FileName, [In] short Result);

    /// <summary>
    /// Keeps ref on FileNames so a handler can swap the array, just as the interface method can.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_BeforeLoadFileEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] ref Array FileNames);

    /// <summary>
    /// Keeps the ref NewName and out CancelDefault of DoGetNewFileName, so both values still flow
    /// back to the caller.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_DoGetNewFileNameEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr), Out] ref string NewName, [In, MarshalAs(UnmanagedType.BStr)] string OldName, out bool CancelDefault);

    /// <summary>
    /// Keeps out Cancel from RequestChangeFileName, so any handler of this type must assign it.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_RequestChangeFileNameEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In] vbext_FileType FileType, [In, MarshalAs(UnmanagedType.BStr)] string NewName, [In, MarshalAs(UnmanagedType.BStr)] string OldName, out bool Cancel);

    [ComVisible(false)]
    public delegate void _dispVBFileControlEvents_RequestWriteFileEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In, MarshalAs(UnmanagedType.BStr)] string FileName, out bool Cancel);

    /// <summary>
    /// An event interface implemented by objects that test for VBProjects added to  or removed from the Projects collection.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("0002E190-0000-0000-C000-000000000046")]
    public interface _dispVBProjectsEvents
    {
        /// <summary>
        /// Project-level counterpart of the component events, with dispatch ids 1 to 4 and no
        /// ItemSelected or ItemReloaded.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void ItemAdded([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(2)]
        void ItemRemoved([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject);
        /// <summary>
        /// As with components, OldName is the previous name as a BSTR; the current name must be
        /// read from the VBProject.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(3)]
        void ItemRenamed([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In, MarshalAs(UnmanagedType.BStr)] string OldName);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(4)]
        void ItemActivated([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject);
    }

    /// <summary>
    /// The four project delegates are declared alphabetically and each matches one method of
    /// _dispVBProjectsEvents.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispVBProjectsEvents_ItemActivatedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject);

    [ComVisible(false)]
    public delegate void _dispVBProjectsEvents_ItemAddedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject);

    [ComVisible(false)]
    public delegate void _dispVBProjectsEvents_ItemRemovedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject);

    /// <summary>
    /// Carries the extra OldName BSTR of ItemRenamed; it is the only project delegate with two
    /// parameters.
    /// </summary>
    [ComVisible(false)]
    public delegate void _dispVBProjectsEvents_ItemRenamedEventHandler([In, MarshalAs(UnmanagedType.Interface)] VBProject VBProject, [In, MarshalAs(UnmanagedType.BStr)] string OldName);

    /// <summary>
    /// Disconnect modes
    /// </summary>
    [Guid("A3047830-333C-11CE-BFDC-08002B2B8CDA")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum vbextDisconnectMode
    {
        /// <summary>
        /// The values are written out explicitly because the enum crosses the COM boundary as its
        /// number; changing 0 or 1 would change what the host receives.
        /// </summary>
        vbextHostShutdown = 0,
        vbextUserClosed = 1
    }

    /// <summary>
    /// File types
    /// </summary>
    [Guid("06A03650-2369-11CE-BFDC-08002B2B8CDA")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum vbextFileTypes
    {
        /// <summary>
        /// Explicit values from 0 to 12 fix each file type to its number on the COM side. The file
        /// control events above take vbext_FileType, not this enum.
        /// </summary>
        vbextFileTypeForm = 0,
        vbextFileTypeModule = 1,
        vbextFileTypeClass = 2,
        vbextFileTypeProject = 3,
        vbextFileTypeExe = 4,
        vbextFileTypeFrx = 5,
        vbextFileTypeRes = 6,
        vbextFileTypeUserControl = 7,
        vbextFileTypePropertyPage = 8,
        vbextFileTypeDocObject = 9,
        vbextFileTypeBinary = 10,
        vbextFileTypeGroupProject = 11,
        /// <summary>
        /// The last value is 12. Adding a member without an explicit value would give it 13, the
        /// next number after this one.
        /// </summary>
        vbextFileTypeDesigners = 12
    }
}
