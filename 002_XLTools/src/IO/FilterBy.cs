/*
 * Names four file properties that a filter can be set to match against.
 */
namespace XL.Tools.IO
{
    public enum FilterBy
    {
        DirectoryName,
        Extension,
        FileName,
        Path
    }
}
