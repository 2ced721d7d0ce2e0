/*
 * Exposes TaxYear and InitialWorkingDirectory from the static BackupRestore.CommonProperties
 * class, reading them inside a private application domain created at construction. Each getter
 * runs a callback there that writes the value into the domain's shared "result" slot, then reads
 * it back. The value is cached in a field so later reads skip the domain. Dispose unloads the
 * domain.
 */
namespace BackupRestore.DomainWrappers
{
  #region Class

  //
  // Class:         CommonProperties
  // Description:   Can be applied across domains
  //

  public class CommonProperties : System.IDisposable
  {
    #region - Private Members -

    private System.AppDomain Domain = null;

    private bool Disposed = false;

    /// <summary>
    /// The getters fill these caches on first read, and null means the value has not been fetched
    /// yet.
    /// </summary>
    private string _TaxYear = null;
    private string _InitialWorkingDirectory = null;

    #endregion

    #region - Constructor -

    public CommonProperties()
    {
      Domain = System.AppDomain.CreateDomain("common properties");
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
      if (Disposed) return;

      if (disposing)
      {
        System.AppDomain.Unload(Domain);
      }

      Disposed = true;
    }
    #endregion

    #region - Public Members -

    public string TaxYear
    {
      get
      {
        // An empty string also counts as missing, so a null or empty value is fetched again on
        // every read.
        if (string.IsNullOrEmpty(_TaxYear))
        {
          Domain.DoCallBack(new System.CrossAppDomainDelegate(() =>
          {
            var currentDomain = System.AppDomain.CurrentDomain;
            currentDomain.SetData("result", BackupRestore.CommonProperties.TaxYear);
          }));

          // The as cast yields null instead of throwing when the slot holds something other than a
          // string.
          _TaxYear = Domain.GetData("result") as string;
        }

        return _TaxYear;
      }
    }

    public string InitialWorkingDirectory
    {
      get
      {
        if (string.IsNullOrEmpty(_InitialWorkingDirectory))
        {
          Domain.DoCallBack(new System.CrossAppDomainDelegate(() =>
          {
            var currentDomain = System.AppDomain.CurrentDomain;
            currentDomain.SetData("result", BackupRestore.CommonProperties.InitialWorkingDirectory);
          }));

          _InitialWorkingDirectory = Domain.GetData("result") as string;
        }

        return _InitialWorkingDirectory;
      }
    }

    #endregion
  }

  #endregion
}
