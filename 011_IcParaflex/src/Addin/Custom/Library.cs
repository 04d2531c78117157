namespace IcParaflex.Addin.Custom
{
    /// <summary>
    /// Opens the material library through OKEQuery.
    /// </summary>
    public class Library
    {
        public void OpenLibraryMaterial()
        {
            new OKEQuery.OKEQuery().OpenLibraryMaterial();
        }
    }
}
