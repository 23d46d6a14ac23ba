/*
 * Declares managed views of COM automation interfaces and coclasses for an object model of
 * properties, references, selections, menus and components. Every member is an extern InternalCall
 * stub with no managed body: the runtime forwards each call to the underlying COM object, finds
 * the member by its DispId, and uses MarshalAs to convert arguments and results between CLR types
 * and VARIANT, BSTR, IUnknown or IDispatch. Objects lead to one another through properties such as
 * Parent, Collection, Application and VBE. The collection types expose Item at DispId 0 and
 * GetEnumerator at DispId -4, which is what lets foreach walk them.
 */
namespace VBIDE
{
    /// <summary>
    /// ComImport marks the type as defined by COM, and the Guid is the interface ID the runtime
    /// asks for when a COM object is cast to Property. TypeLibType 4160 is 4096 (FDispatchable)
    /// plus 64 (FDual), so the interface is dual. A dual ComImport interface is called through
    /// vtable slots laid out in declaration order, so reordering, adding or removing members here
    /// would send calls to the wrong slot.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.TypeLibType(((short)4160))]
    [System.Runtime.InteropServices.Guid("0002E18D-0000-0000-C000-000000000046")]
    public interface Property
    {
        /// <summary>
        /// DispId 0 makes Value the default member. The VARIANT arrives as object, so its CLR type
        /// depends on what the COM side stored; callers must check or cast it before use, and a
        /// value they set is converted into a VARIANT on the way in.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        object Value { [System.Runtime.InteropServices.DispId(0)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        get; [System.Runtime.InteropServices.DispId(0)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [param: System.Runtime.InteropServices.In()]
        [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        set; }

        /// <summary>
        /// IndexerName renames this C# indexer to IndexedValue in metadata. It takes one required
        /// index and three optional ones, each sent as a VARIANT; Type.Missing can be passed for
        /// the unused trailing indices.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("IndexedValue")]
        [System.Runtime.InteropServices.DispId(3)]
        object this[
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object Index1, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object Index2, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object Index3, 
            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object Index4] { [System.Runtime.InteropServices.DispId(3)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        get; [System.Runtime.InteropServices.DispId(3)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [param: System.Runtime.InteropServices.In()]
        [param: System.Runtime.InteropServices.Optional()]
        [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        set; }

        /// <summary>
        /// Read-only 16-bit value with no setter, so assigning it does not compile.
        /// </summary>
        [System.Runtime.InteropServices.DispId(4)]
        short NumIndices { [System.Runtime.InteropServices.DispId(4)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; }

        /// <summary>
        /// TypeLibFunc 65 is 64 (FHidden) plus 1 (FRestricted). The result is typed only as object
        /// and marshaled as IDispatch, so callers need late binding, such as dynamic or reflection,
        /// to use its members.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1)]
        object Application { [System.Runtime.InteropServices.DispId(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.TypeLibFunc(((short)65))]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        get; }

        /// <summary>
        /// TypeLibFunc 64 is FHidden alone. Parent and Collection both return a Properties pointer,
        /// at different DispIds (2 and 42).
        /// </summary>
        [System.Runtime.InteropServices.DispId(2)]
        Properties Parent { [System.Runtime.InteropServices.DispId(2)]
        [System.Runtime.InteropServices.TypeLibFunc(((short)64))]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        /// <summary>
        /// The BSTR result is converted to a managed string.
        /// </summary>
        [System.Runtime.InteropServices.DispId(40)]
        string Name { [System.Runtime.InteropServices.DispId(40)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        get; }

        /// <summary>
        /// Property exposes VBE at DispId 41, while Reference exposes it at 1610743809. DispIds are
        /// scoped to one interface, so a number only needs to be unique within the interface that
        /// declares it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(41)]
        VBE VBE { [System.Runtime.InteropServices.DispId(41)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        [System.Runtime.InteropServices.DispId(42)]
        Properties Collection { [System.Runtime.InteropServices.DispId(42)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        /// <summary>
        /// Unlike Application, this property uses IUnknown in both directions. Any COM object can
        /// be read or assigned without an IDispatch implementation, and a read hands back a runtime
        /// wrapper around the pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispId(45)]
        object Object { [System.Runtime.InteropServices.DispId(45)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        get; [System.Runtime.InteropServices.DispId(45)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [param: System.Runtime.InteropServices.In()]
        [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        set; }
    }

    /// <summary>
    /// TypeLibType 4288 is 4096 (FDispatchable) plus 128 (FNonExtensible) plus 64 (FDual). Every
    /// member of Reference is a read-only getter.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("0002E17D-0000-0000-C000-000000000046")]
    [System.Runtime.InteropServices.TypeLibType(((short)4288))]
    public interface Reference
    {
        /// <summary>
        /// The DispIds 1610743808 through 1610743817 rise by one in declaration order, one per
        /// member, so each one stays paired with its vtable slot.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743808)]
        References Collection { [System.Runtime.InteropServices.DispId(1610743808)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        [System.Runtime.InteropServices.DispId(1610743809)]
        VBE VBE { [System.Runtime.InteropServices.DispId(1610743809)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        [System.Runtime.InteropServices.DispId(1610743810)]
        string Name { [System.Runtime.InteropServices.DispId(1610743810)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        get; }

        /// <summary>
        /// The identifier comes back as a string, not a System.Guid. It is the same string form
        /// that ReferencesClass.AddFromGuid takes, together with Major and Minor.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743811)]
        string Guid { [System.Runtime.InteropServices.DispId(1610743811)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        get; }

        /// <summary>
        /// Major and Minor are 32-bit integers matching the two int parameters of AddFromGuid, so a
        /// Reference read here supplies all three arguments for that call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743812)]
        int Major { [System.Runtime.InteropServices.DispId(1610743812)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; }

        [System.Runtime.InteropServices.DispId(1610743813)]
        int Minor { [System.Runtime.InteropServices.DispId(1610743813)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; }

        [System.Runtime.InteropServices.DispId(1610743814)]
        string FullPath { [System.Runtime.InteropServices.DispId(1610743814)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        get; }

        /// <summary>
        /// A bool with no MarshalAs uses VARIANT_BOOL by default in COM interop, where -1 is true
        /// and 0 is false, and it is converted to a CLR true or false.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743815)]
        bool BuiltIn { [System.Runtime.InteropServices.DispId(1610743815)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; }

        [System.Runtime.InteropServices.DispId(1610743816)]
        bool IsBroken { [System.Runtime.InteropServices.DispId(1610743816)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; }

        /// <summary>
        /// The 32-bit COM value is surfaced as the vbext_RefKind enum without any range check, so a
        /// value outside the declared members still reaches the caller unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743817)]
        vbext_RefKind Type { [System.Runtime.InteropServices.DispId(1610743817)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; }

        [System.Runtime.InteropServices.DispId(1610743818)]
        string Description { [System.Runtime.InteropServices.DispId(1610743818)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        get; }
    }

    /// <summary>
    /// In a ComImport class the Guid is the class ID used to create the COM object. TypeLibType 2
    /// is FCanCreate, and ClassInterface 0 is None, so only the listed interfaces are exposed.
    /// ComSourceInterfaces names the outgoing event interface as a list separated by null
    /// characters and ended by two, and the runtime uses it to connect handlers added through
    /// _dispReferences_Events_Event. DefaultMember points at the Item method, and a method gives no
    /// C# indexer syntax, so C# code calls Item explicitly.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Reflection.DefaultMemberAttribute("Item")]
    [System.Runtime.InteropServices.ComSourceInterfaces("VBIDE._dispReferences_Events\0\0")]
    [System.Runtime.InteropServices.Guid("0002E17B-0000-0000-C000-000000000046")]
    [System.Runtime.InteropServices.TypeLibType(((short)2))]
    [System.Runtime.InteropServices.ClassInterface(((short)0))]
    public class ReferencesClass : _References, References, _dispReferences_Events_Event, System.Collections.IEnumerable
    {
        /// <summary>
        /// Index travels as a VARIANT, so the caller's CLR type becomes the matching VARIANT type,
        /// and the COM object decides which index kinds it accepts. An index it rejects comes back
        /// as an exception.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern Reference Item([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object Index);

        /// <summary>
        /// DispId -4 is the standard new-enumerator ID. The custom marshaler wraps the COM
        /// IEnumVARIANT as an IEnumerator, so each MoveNext fetches the next VARIANT, and Current
        /// is an object that must be cast to Reference.
        /// </summary>
        [System.Runtime.InteropServices.DispId(-4)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Returns the Reference the COM side creates. The DispIds 1610743813 to 1610743815
        /// continue this interface's own sequence; the same numbers in Reference belong to a
        /// different interface and do not clash.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743813)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern Reference AddFromGuid(
                            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Guid, [System.Runtime.InteropServices.In()] int Major, 
                            [System.Runtime.InteropServices.In()] int Minor);

        /// <summary>
        /// The file name is passed as a BSTR, and the new Reference is returned.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743814)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern Reference AddFromFile(
                            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);

        /// <summary>
        /// Remove takes the Reference object itself rather than an index, so a caller first obtains
        /// it through Item, enumeration or one of the Add methods.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743815)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Remove(
                            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Reference Reference);
    }

    /// <summary>
    /// TypeLibType 4176 is 4096 (FDispatchable) plus 64 (FDual) plus 16 (FHidden). The interface
    /// inherits IEnumerable and also declares GetEnumerator itself, which gives that method its own
    /// DispId and vtable slot here.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Reflection.DefaultMemberAttribute("Item")]
    [System.Runtime.InteropServices.Guid("EF404E1C-EDA6-101A-8DAF-00DD010F7EBB")]
    [System.Runtime.InteropServices.TypeLibType(((short)4176))]
    public interface SelectedComponents : System.Collections.IEnumerable
    {
        /// <summary>
        /// Unlike ReferencesClass.Item, the index here is a plain 32-bit int, not a VARIANT, so
        /// only numeric indexing is possible.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        Component Item([System.Runtime.InteropServices.In()] int Index);

        [System.Runtime.InteropServices.DispId(1)]
        Application Application { [System.Runtime.InteropServices.DispId(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        /// <summary>
        /// Parent leads from the selection back to its VBProject.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2)]
        VBProject Parent { [System.Runtime.InteropServices.DispId(2)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        /// <summary>
        /// By default, COM interop turns a failing HRESULT from any member, this getter included,
        /// into an exception rather than a return value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(10)]
        int Count { [System.Runtime.InteropServices.DispId(10)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; }

        /// <summary>
        /// TypeLibFunc 1 is FRestricted, which hides the member from late-bound scripting callers;
        /// C# foreach still reaches it through IEnumerable.
        /// </summary>
        [System.Runtime.InteropServices.DispId(-4)]
        [System.Runtime.InteropServices.TypeLibFunc(((short)1))]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Same layout as SelectedComponents, but Count sits at DispId 40 rather than 10 and Parent
    /// returns FormTemplate, so the two interfaces cannot be treated as one.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Reflection.DefaultMemberAttribute("Item")]
    [System.Runtime.InteropServices.Guid("79B1F926-EC2C-101A-B1F9-08002B2B8CDA")]
    [System.Runtime.InteropServices.TypeLibType(((short)4176))]
    public interface SelectedControlTemplates : System.Collections.IEnumerable
    {
        /// <summary>
        /// The int parameter is named Item, the same as the method, so a C# named argument is
        /// written as Item: followed by the number.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        ControlTemplate Item([System.Runtime.InteropServices.In()] int Item);

        [System.Runtime.InteropServices.DispId(1)]
        Application Application { [System.Runtime.InteropServices.DispId(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        [System.Runtime.InteropServices.DispId(2)]
        FormTemplate Parent { [System.Runtime.InteropServices.DispId(2)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        [System.Runtime.InteropServices.DispId(40)]
        int Count { [System.Runtime.InteropServices.DispId(40)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; }

        [System.Runtime.InteropServices.DispId(-4)]
        [System.Runtime.InteropServices.TypeLibFunc(((short)1))]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Class ID, FCanCreate and ClassInterface None work as in ReferencesClass, with
    /// _dispSelectedVBControlsEvents as the event source wired through
    /// _dispSelectedVBControlsEvents_Event.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Reflection.DefaultMemberAttribute("Item")]
    [System.Runtime.InteropServices.ComSourceInterfaces("VBIDE._dispSelectedVBControlsEvents\0\0")]
    [System.Runtime.InteropServices.Guid("0002E126-0000-0000-C000-000000000046")]
    [System.Runtime.InteropServices.TypeLibType(((short)2))]
    [System.Runtime.InteropServices.ClassInterface(((short)0))]
    public class SelectedVBControlsClass : _SelectedControls, SelectedVBControls, _dispSelectedVBControlsEvents_Event, System.Collections.IEnumerable
    {
        /// <summary>
        /// Both indices are VARIANTs. ControlIndex is optional, so Type.Missing can be passed when
        /// only CollectionIndex is used.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern VBControl Item(
                            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object CollectionIndex, 
                            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.Optional()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object ControlIndex);

        [System.Runtime.InteropServices.DispId(-4)]
        [System.Runtime.InteropServices.TypeLibFunc(((short)1))]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// Clear returns the COM method's 32-bit result unchanged; only a failing HRESULT is turned
        /// into an exception, and any other value reaches the caller as is.
        /// </summary>
        [System.Runtime.InteropServices.DispId(43)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int Clear();

        /// <summary>
        /// Cut and Copy take no arguments and return nothing. With Clear, they occupy consecutive
        /// DispIds 43, 44 and 45.
        /// </summary>
        [System.Runtime.InteropServices.DispId(44)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Cut();

        [System.Runtime.InteropServices.DispId(45)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Copy();
    }

    /// <summary>
    /// TypeLibType 4176 decodes as for SelectedComponents. DefaultMember names the MenuItems
    /// property, which also holds DispId 0, so both ways of reaching the default member land on the
    /// same getter.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Reflection.DefaultMemberAttribute("MenuItems")]
    [System.Runtime.InteropServices.Guid("EF404E15-EDA6-101A-8DAF-00DD010F7EBB")]
    [System.Runtime.InteropServices.TypeLibType(((short)4176))]
    public interface SubMenu
    {
        [System.Runtime.InteropServices.DispId(0)]
        MenuItems MenuItems { [System.Runtime.InteropServices.DispId(0)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        [System.Runtime.InteropServices.DispId(1)]
        Application Application { [System.Runtime.InteropServices.DispId(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        /// <summary>
        /// MenuItems at DispId 0 and Parent at DispId 2 both return the MenuItems type, yet through
        /// separate members, so each needs its own vtable slot and neither can be removed.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2)]
        MenuItems Parent { [System.Runtime.InteropServices.DispId(2)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        get; }

        /// <summary>
        /// Caption can be read and written; both directions convert between string and BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispId(100)]
        string Caption { [System.Runtime.InteropServices.DispId(100)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        get; [System.Runtime.InteropServices.DispId(100)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [param: System.Runtime.InteropServices.In()]
        [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        set; }

        /// <summary>
        /// Enabled is read and written as a VARIANT_BOOL by default, the same conversion as
        /// Reference.BuiltIn.
        /// </summary>
        [System.Runtime.InteropServices.DispId(101)]
        bool Enabled { [System.Runtime.InteropServices.DispId(101)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        get; [System.Runtime.InteropServices.DispId(101)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [param: System.Runtime.InteropServices.In()]
        set; }
    }

    /// <summary>
    /// Class ID, FCanCreate and ClassInterface None work as in the other classes. This class lists
    /// no event source and does not implement IEnumerable, so it has no handlers to attach and
    /// cannot be used with foreach.
    /// </summary>
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.ClassInterface(((short)0))]
    [System.Runtime.InteropServices.Guid("0002E145-0000-0000-C000-000000000046")]
    [System.Runtime.InteropServices.TypeLibType(((short)2))]
    public class VBComponentClass : _VBComponent, VBComponent
    {
        /// <summary>
        /// Returns the COM method's Boolean result as a bool; a failed HRESULT raises an exception
        /// instead.
        /// </summary>
        [System.Runtime.InteropServices.DispId(12)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool SaveAs(
                    [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string NewFileName);

        [System.Runtime.InteropServices.DispId(46)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void InsertFile(
                    [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);

        [System.Runtime.InteropServices.DispId(47)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Reload();

        /// <summary>
        /// DesignerWindow is a method, not a property, so it is called with parentheses and returns
        /// a Window interface pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispId(57)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern Window DesignerWindow();

        /// <summary>
        /// Key and result are both BSTRs, so every value is a string. Non-string data must be
        /// formatted by the caller before WriteProperty and parsed again after ReadProperty.
        /// </summary>
        [System.Runtime.InteropServices.DispId(58)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string ReadProperty(
                            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Key);

        /// <summary>
        /// Takes the same string Key form as ReadProperty, with the value as a second BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispId(59)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void WriteProperty(
                            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Key, 
                            [System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Value);

        /// <summary>
        /// Activate takes no arguments and returns nothing; like every member here, it reports
        /// failure only through an exception.
        /// </summary>
        [System.Runtime.InteropServices.DispId(60)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Activate();
    }
}
