/*
 * Looks up the setup-file and updates directories through the static
 * BackupRestore.CommonOperations class, running each lookup inside a private application domain
 * created at construction. Each callback stores its string in that domain's "result" slot, which
 * the caller reads once DoCallBack returns. Dispose unloads the domain, so the methods must be
 * called before it.
 */
namespace BackupRestore.DomainWrappers
{
  #region Class

  //
  // Class:         CommonOperations
  // Description:   Can be applied across domains
  //

  public class CommonOperations : System.IDisposable
  {
    #region - Private Members -

    private System.AppDomain Domain = null;

    private bool Disposed = false;

    #endregion

    #region - Constructor -

    public CommonOperations()
    {
      Domain = System.AppDomain.CreateDomain("common operations");
    }

    #endregion

    #region - IDisposable Implementation -

    public void Dispose()
    {
      Dispose(true);
      System.GC.SuppressFinalize(this);
    }

    protected virtual void Dispose(bool disposing)
    {
      // The guard makes a second Dispose do nothing instead of unloading the domain twice.
      if (Disposed) return;

      if (disposing)
      {
        System.AppDomain.Unload(Domain);
      }

      Disposed = true;
    }
    #endregion

    #region - Public Methods -

    public string GetSetupFileDirectory()
    {
      Domain.DoCallBack(new System.CrossAppDomainDelegate(() =>
      {
        var currentDomain = System.AppDomain.CurrentDomain;
        currentDomain.SetData("result", BackupRestore.CommonOperations.GetSetupFileDirectory());
      }));

      // Both methods use the same "result" key, so each call overwrites the value left by the
      // previous one.
      return (string)Domain.GetData("result");
    }

    public string GetUpdatesDirectory()
    {
      Domain.DoCallBack(new System.CrossAppDomainDelegate(() =>
      {
        var currentDomain = System.AppDomain.CurrentDomain;
        currentDomain.SetData("result", BackupRestore.CommonOperations.GetUpdatesDirectory());
      }));

      return (string)Domain.GetData("result");
    }

    #endregion
  }

  #endregion
}
