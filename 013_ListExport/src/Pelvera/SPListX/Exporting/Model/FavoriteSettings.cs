using System;

using System.Collections.Generic;



using System.Xml;

using System.Xml.Serialization;





using System.IO;







namespace Pelvera.SPListX.Exporting.Model

{

    /// <summary>
    /// The root element of the favourites file; fields written as elements, so renaming one breaks
    /// loading of saved files.
    /// </summary>
    [XmlRoot("FavoriteSettings", Namespace = "http://schemas.pelvera.com/SPListX/FavoriteSettings")]

    public class FavoriteSettings

    {

        [XmlElement]

        public bool UseFavoritesAsSuggestions = false;



        /// <summary>
        /// These two have no initializer and are null until set; XmlSerializer leaves a null out of
        /// the file.
        /// </summary>
        [XmlElement]

        public string DefaultSharePointFavorite ;



        [XmlElement]

        public string DefaultFileSystemFavorite;



        [XmlArrayItem("Url")]

        [XmlArray("SharePointUrl")]

        public List<String> SharePointUrl = new List<string>();



        [XmlArray("FileSystemPath")]

        [XmlArrayItem("Path")]

        public List<String> FileSystemUrl = new List<string>();



        [XmlArrayItem("Keyword")]

        [XmlArray("SearchKeyword")]

        public List<String> SearchKeyword = new List<string>();

        

        /// <summary>
        /// Only stores the limit; nothing in this class trims the lists to it.
        /// </summary>
        [XmlElement]

        public int FavoritesMaxLimit = 100;

    }



}
