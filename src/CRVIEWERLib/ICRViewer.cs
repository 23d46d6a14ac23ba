/*
 * Declares managed views of COM interfaces for a report viewer component, so .NET code can call
 * the COM object through runtime callable wrappers; no member here has a body, and each call goes
 * straight to the COM side. ComImport plus Guid ties each interface to a COM IID, so casting a COM
 * object to one of these types asks that object for the IID and throws InvalidCastException if it
 * refuses. Dual interfaces can be reached by vtable or by DispId, while the IUnknown-only ones are
 * reached by vtable position alone, so member order is part of the contract throughout. No state
 * lives here; the COM objects behind the interfaces hold it.
 */
namespace CRVIEWERLib {
  using System.Collections;

  /// <summary>
  /// An enumerable field collection: redeclaring GetEnumerator with new gives the COM member its
  /// own slot in this interface, so a foreach over a value typed as ICRFields calls the COM
  /// enumerator.
  /// </summary>
  [System.Runtime.InteropServices.ComImportAttribute()]
  [System.Runtime.InteropServices.GuidAttribute("75C66E65-8949-11D2-BF6D-00A0C9DA4FA2")]
  [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
  public interface ICRFields : System.Collections.IEnumerable {
    
    /// <summary>
    /// DispId -4 is the standard DISPID_NEWENUM, the id Automation clients use to ask a collection
    /// for its enumerator; the custom marshaler wraps the IEnumVARIANT that comes back as an
    /// IEnumerator, so each item arrives as a VARIANT converted to object.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(-4)]
    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, Cu" +
        "stomMarshalers, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d5" +
        "0a3a")]
    [System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1)))]
    new System.Collections.IEnumerator GetEnumerator();
  }
  
  [System.Runtime.InteropServices.ComImportAttribute()]
  [System.Runtime.InteropServices.GuidAttribute("75347085-7260-11D1-BE46-00A0C95A6A5C")]
  [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
  public interface ICRVEventInfo {
    
    /// <summary>
    /// UnmanagedType.Struct on an object return means a VARIANT, so the caller gets whatever the
    /// variant holds (a boxed value, a COM wrapper or null) and must test or cast it before use.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(6)]
    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
    object GetFields();
  }
  
  /// <summary>
  /// DefaultMember names ReportName, which also carries DispId 0, the standard DISPID_VALUE, so
  /// late-bound callers reach it without naming it.
  /// </summary>
  [System.Runtime.InteropServices.ComImportAttribute()]
  [System.Reflection.DefaultMemberAttribute("ReportName")]
  [System.Runtime.InteropServices.GuidAttribute("C4847595-972C-11D0-9567-00A0C9273C2A")]
  [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4176)))]
  public interface ICRViewer {
    
    /// <summary>
    /// Both accessors marshal as BSTR, so a .NET string crosses as a COM string allocated for the
    /// call and the getter's BSTR becomes a new .NET string.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(0)]
    string ReportName {
      [System.Runtime.InteropServices.DispIdAttribute(0)]
      [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(0)]
      [param: System.Runtime.InteropServices.InAttribute()]
      [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
      set;
    }
    
    /// <summary>
    /// Every accessor of every property takes its own vtable slot, getter before setter, in
    /// declaration order; inserting or moving a property shifts all later slots, and early-bound
    /// calls then reach the wrong COM method with no compile-time error.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1)]
    int ShowGroupTree {
      [System.Runtime.InteropServices.DispIdAttribute(1)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(1)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    /// <summary>
    /// These switches are plain int rather than bool, so which values count as on or off is decided
    /// by the COM object; nothing here checks or translates them.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(2)]
    int ShowToolbar {
      [System.Runtime.InteropServices.DispIdAttribute(2)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(2)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(3)]
    int HasGroupTree {
      [System.Runtime.InteropServices.DispIdAttribute(3)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(3)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(4)]
    int HasNavigationControls {
      [System.Runtime.InteropServices.DispIdAttribute(4)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(4)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(5)]
    int HasStopButton {
      [System.Runtime.InteropServices.DispIdAttribute(5)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(5)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(6)]
    int HasPrintButton {
      [System.Runtime.InteropServices.DispIdAttribute(6)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(6)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(7)]
    int HasZoomControl {
      [System.Runtime.InteropServices.DispIdAttribute(7)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(7)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(8)]
    int HasCloseButton {
      [System.Runtime.InteropServices.DispIdAttribute(8)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(8)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(9)]
    int HasProgressControl {
      [System.Runtime.InteropServices.DispIdAttribute(9)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(9)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(10)]
    int HasSearchControl {
      [System.Runtime.InteropServices.DispIdAttribute(10)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(10)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(11)]
    int HasRefreshButton {
      [System.Runtime.InteropServices.DispIdAttribute(11)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(11)]
      [param: System.Runtime.InteropServices.InAttribute()]
      set;
    }
    
    /// <summary>
    /// In() is InAttribute written without its suffix, so this setter marshals the same way as the
    /// ones above.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(12)]
    int CanDrillDown {
      [System.Runtime.InteropServices.DispIdAttribute(12)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(12)]
      [param: System.Runtime.InteropServices.In()]
      set;
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(13)]
    int HasAnimationCtrl {
      [System.Runtime.InteropServices.DispIdAttribute(13)]
      get;
      [System.Runtime.InteropServices.DispIdAttribute(13)]
      [param: System.Runtime.InteropServices.In()]
      set;
    }
  }
  
  /// <summary>
  /// Extends ICRViewer. COM interop does not carry inherited members into this vtable, so every
  /// ICRViewer member is declared again first, in ICRViewer's order; adding or reordering members
  /// in either interface shifts the slots below.
  /// </summary>
  [System.Runtime.InteropServices.ComImportAttribute()]
  [System.Reflection.DefaultMemberAttribute("ReportName")]
  [System.Runtime.InteropServices.GuidAttribute("9CC31500-346E-11D1-88D3-00A0C9311D28")]
  [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4176)))]
  public interface ICRViewer2 : ICRViewer {
    /// <summary>
    /// DispId 0 again makes ReportName the default member when callers bind late through
    /// ICRViewer2.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(0)]
    new string ReportName { [System.Runtime.InteropServices.DispIdAttribute(0)] [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] get; [System.Runtime.InteropServices.DispIdAttribute(0)] [param: System.Runtime.InteropServices.InAttribute()] [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] set; }
    [System.Runtime.InteropServices.DispIdAttribute(1)]
    new int ShowGroupTree { [System.Runtime.InteropServices.DispIdAttribute(1)] get; [System.Runtime.InteropServices.DispIdAttribute(1)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(2)]
    new int ShowToolbar { [System.Runtime.InteropServices.DispIdAttribute(2)] get; [System.Runtime.InteropServices.DispIdAttribute(2)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(3)]
    new int HasGroupTree { [System.Runtime.InteropServices.DispIdAttribute(3)] get; [System.Runtime.InteropServices.DispIdAttribute(3)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(4)]
    new int HasNavigationControls { [System.Runtime.InteropServices.DispIdAttribute(4)] get; [System.Runtime.InteropServices.DispIdAttribute(4)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(5)]
    new int HasStopButton { [System.Runtime.InteropServices.DispIdAttribute(5)] get; [System.Runtime.InteropServices.DispIdAttribute(5)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(6)]
    new int HasPrintButton { [System.Runtime.InteropServices.DispIdAttribute(6)] get; [System.Runtime.InteropServices.DispIdAttribute(6)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(7)]
    new int HasZoomControl { [System.Runtime.InteropServices.DispIdAttribute(7)] get; [System.Runtime.InteropServices.DispIdAttribute(7)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(8)]
    new int HasCloseButton { [System.Runtime.InteropServices.DispIdAttribute(8)] get; [System.Runtime.InteropServices.DispIdAttribute(8)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(9)]
    new int HasProgressControl { [System.Runtime.InteropServices.DispIdAttribute(9)] get; [System.Runtime.InteropServices.DispIdAttribute(9)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(10)]
    new int HasSearchControl { [System.Runtime.InteropServices.DispIdAttribute(10)] get; [System.Runtime.InteropServices.DispIdAttribute(10)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(11)]
    new int HasRefreshButton { [System.Runtime.InteropServices.DispIdAttribute(11)] get; [System.Runtime.InteropServices.DispIdAttribute(11)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(12)]
    new int CanDrillDown { [System.Runtime.InteropServices.DispIdAttribute(12)] get; [System.Runtime.InteropServices.DispIdAttribute(12)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    [System.Runtime.InteropServices.DispIdAttribute(13)]
    new int HasAnimationCtrl { [System.Runtime.InteropServices.DispIdAttribute(13)] get; [System.Runtime.InteropServices.DispIdAttribute(13)] [param: System.Runtime.InteropServices.InAttribute()] set; }
    
    /// <summary>
    /// The members new to ICRViewer2 take DispIds 206 to 208 instead of continuing from 13, so
    /// late-bound calls must use these numbers, while early-bound calls depend only on their
    /// position after the redeclared ICRViewer members.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(206)]
    void OnCInfoCallBack([System.Runtime.InteropServices.InAttribute()] int wParam, [System.Runtime.InteropServices.InAttribute()] int lParam);
    
    /// <summary>
    /// Because PreserveSig is not set, the runtime checks the HRESULT of this parameterless call
    /// and turns a failure into a COMException; that exception is the only failure signal the
    /// caller gets.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(207)]
    void BindToServer();
    
    [System.Runtime.InteropServices.DispIdAttribute(208)]
    void ViewReport();
  }
  
  /// <summary>
  /// IUnknown-only, so there are no DispIds and no late binding: each method is reached only by its
  /// vtable position after IUnknown's three methods, which makes the declared order binding.
  /// </summary>
  [System.Runtime.InteropServices.ComImportAttribute()]
  [System.Runtime.InteropServices.GuidAttribute("81CBB971-8E0A-11D2-BF71-00A0C9DA4FA2")]
  [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
  public interface ICollectCRFields {
    /// <summary>
    /// The result is marshalled as a COM interface pointer and wrapped as CRField; the interface
    /// does not say what range Index must fall in, and an index the COM side rejects surfaces as a
    /// COMException from its failing HRESULT.
    /// </summary>
    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
    CRField GetItem([System.Runtime.InteropServices.InAttribute()] int Index);
    
    /// <summary>
    /// Without PreserveSig, the int is read as the COM method's out-retval while the runtime checks
    /// the HRESULT, so a failure throws rather than returning a count.
    /// </summary>
    int GetCount();
    
    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
    IEnumCRFields EnumCRFields();
    
    /// <summary>
    /// Whatever value comes back when no field is selected is decided by the COM object, not by
    /// this declaration.
    /// </summary>
    int GetSelectedFieldIndex();
  }
  
  [System.Runtime.InteropServices.ComImportAttribute()]
  [System.Runtime.InteropServices.GuidAttribute("3DCC8FB1-C434-11D1-A817-00A0C92784CD")]
  [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(16)))]
  public interface ICrystalReportSourcePackage {
    [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
    IEnumCrystalReportSource EnumCrystalReportSource();
    
    /// <summary>
    /// Unlike ICollectCRFields.GetCount, the count comes back through an out parameter with no
    /// return value; a failing HRESULT still throws, and the caller's variable is then left
    /// unassigned.
    /// </summary>
    void GetCount([System.Runtime.InteropServices.OutAttribute()] out int plCount);
  }
  
  [System.Runtime.InteropServices.ComImportAttribute()]
  [System.Runtime.InteropServices.GuidAttribute("A0E5F37D-CA67-11D1-A817-00A0C92784CD")]
  [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
  [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
  public interface ICrystalReportSourceRouter {
    /// <summary>
    /// pUnknown crosses as a raw IUnknown pointer: a COM wrapper yields its underlying object, a
    /// managed object is exposed through a COM callable wrapper, and null passes a null pointer
    /// that the COM side must accept or reject.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1)]
    void AddReport([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object pUnknown);
  }
}
