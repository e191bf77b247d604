using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using XL.Tools.Properties;

namespace XL.Tools.Controls
{
    /// <summary>
    /// MemberImage is a class that maps common object-oriented member types
    /// to a image that maps to a particular object or member. The available
    /// Image types that can be drawn are:
    ///     
    ///     <ul>
    ///         <li>CONSTANT</li>
    ///         <li>EVENT</li>
    ///         <li>FIELD</li>
    ///         <li>METHOD</li>
    ///         <li>PROPERTY</li>
    ///         <li>UNKNOWN</li>
    ///     </ul>
    /// </summary>
    public class MemberImageList
    {
        /// <summary>
        /// Construct the MemberImage 
        /// </summary>
        public MemberImageList()
        {
            InitializeImageList();
        }

        /// <summary>
        /// The keys passed here must match the strings GetImageKey returns, because list items find
        /// their image by key.
        /// </summary>
        private void InitializeImageList()
        {
            myImageList = new ImageList();
            myImageList.TransparentColor = Color.Magenta;
            myImageList.Images.Add(VS_CONSTANT, Resources.VSObject_Constant);
            myImageList.Images.Add(VS_EVENT, Resources.VSObject_Event);
            myImageList.Images.Add(VS_FIELD, Resources.VSObject_Field);
            myImageList.Images.Add(VS_METHOD, Resources.VSObject_Method);
            myImageList.Images.Add(VS_PROPERTY, Resources.VSObject_Properties);
            myImageList.Images.Add(VS_UNKNOWN, Resources.GreenArrow);
        }

        public ImageList Images
        {
            get { return myImageList; }
        }

        /// <summary>
        /// GetImageKey acquires a string-based MemberImage key based on the 
        /// MemberType passed through memberType.
        /// </summary>
        /// <param name="memberType">The object-oriented member type</param>
        /// <returns>A string representing the image key.</returns>
        public string GetImageKey(MemberTypes memberType)
        {
            // Constructors share the method image. Member types not listed, such as nested types,
            // get the UNKNOWN image.
            switch (memberType)
            {
                case MemberTypes.Method:      return VS_METHOD;
                case MemberTypes.Constructor: return VS_METHOD;
                case MemberTypes.Field:       return VS_FIELD;
                case MemberTypes.Property:    return VS_PROPERTY;
                case MemberTypes.Event:       return VS_EVENT;
                default:                      return VS_UNKNOWN;
            }
        }

        private const string VS_CONSTANT = "CONSTANT";
        private const string VS_EVENT = "EVENT";
        private const string VS_FIELD = "FIELD";
        private const string VS_METHOD = "METHOD";
        private const string VS_PROPERTY = "PROPERTY";
        private const string VS_UNKNOWN = "UNKNOWN";

        private ImageList myImageList;
    }
}
