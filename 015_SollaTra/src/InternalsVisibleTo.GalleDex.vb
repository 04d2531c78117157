' 004_GalleDex uses this part's dlgUpdateInfo (CreatePreview writes the file being updated into
' its lblFile, a Friend control of the designer).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GalleDex")>
