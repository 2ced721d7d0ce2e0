/*
 * Forwards each PDF operation to the native library wrapper held in dll, passing the instanceID
 * that identifies this library instance. When dll is null, every method here returns 0 without
 * calling in, so 0 means either that no library is loaded or that the native call itself returned
 * 0. Arguments and integer results pass through unchanged. Only StoreCustomDataFromString does
 * extra work: it copies the managed bytes into a native buffer before the call and releases that
 * buffer afterwards.
 */
using System;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Security;

namespace DebenuPDFLibraryDLL1011
{
  public partial class PDFLibrary
  {
    public int StartPath(double StartX,double StartY)    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryStartPath(instanceID,StartX,StartY);
    }
    public int StoreCustomDataFromFile(string Key,string FileName,int Location,int Options)    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryStoreCustomDataFromFile(instanceID,Key,FileName,Location,Options);
    }
    public int StoreCustomDataFromString(string Key,byte[] NewValue,int Location,int Options)    
    {
      if(dll == null)
        return 0;
      else
      {
        // Pinning stops the garbage collector from moving NewValue while its address is handed to
        // AddToBuffer; NewValue.Length is read next, so NewValue must not be null.
        GCHandle pinnedNewValue = GCHandle.Alloc(NewValue,GCHandleType.Pinned);
        // The native buffer is sized to NewValue.Length bytes (for example 12 bytes for a 12-byte
        // array) and belongs to this call until ReleaseBuffer.
        IntPtr pinnedPointerNewValue = dll.DebenuPDFLibraryCreateBuffer(instanceID,NewValue.Length);
        dll.DebenuPDFLibraryAddToBuffer(instanceID,pinnedPointerNewValue,pinnedNewValue.AddrOfPinnedObject(),NewValue.Length);
        // The store call reads the native copy, so the buffer is released and the pin freed only
        // after it returns; its result is passed back as is.
        int ReturnValue = dll.DebenuPDFLibraryStoreCustomDataFromString(instanceID,Key,pinnedPointerNewValue,Location,Options);
        dll.DebenuPDFLibraryReleaseBuffer(instanceID,pinnedPointerNewValue);
        pinnedNewValue.Free();
        return ReturnValue;
      }
    }
    public int StringResultLength()    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryStringResultLength(instanceID);
    }
    public int TestTempPath()    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryTestTempPath(instanceID);
    }
    public int TransformFile(string InputFileName,string Password,string OutputFileName,int TransformType,int Options)    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryTransformFile(instanceID,InputFileName,Password,OutputFileName,TransformType,Options);
    }
    public int UnlockKey(string LicenseKey)    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryUnlockKey(instanceID,LicenseKey);
    }
    public int Unlocked()    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryUnlocked(instanceID);
    }
    public int UpdateAndFlattenFormField(int Index)    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryUpdateAndFlattenFormField(instanceID,Index);
    }
    public int UpdateAppearanceStream(int Index)    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryUpdateAppearanceStream(instanceID,Index);
    }
    public int UseKerning(int Kern)    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryUseKerning(instanceID,Kern);
    }
    public int UseUnsafeContentStreams(int SafetyLevel)    
    {
      if(dll == null)
        return 0;
      else
        return dll.DebenuPDFLibraryUseUnsafeContentStreams(instanceID,SafetyLevel);
    }
  }}
