// Stand-in for the photo-album site's own Common library (Facade.UserAlbum, AlbumInfo, UserInfo), which is not to be had.
// Only the members SearchAgent uses; the albums and their owners' profiles come from the XML data file that the
// appSetting "AlbumDataFile" names. An album whose owner is missing from the file comes back with no user (null).
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace Common
{
    public static class Facade
    {
        private static UserAlbumFacade userAlbum;

        public static UserAlbumFacade UserAlbum
        {
            get
            {
                if (userAlbum == null)
                    using (Stream stream = File.OpenRead(ConfigurationManager.AppSettings["AlbumDataFile"]))
                        userAlbum = (UserAlbumFacade)new XmlSerializer(typeof(UserAlbumFacade)).Deserialize(stream);
                return userAlbum;
            }
        }
    }

    [XmlRoot("AlbumData")]
    public class UserAlbumFacade
    {
        public List<AlbumInfo> Albums = new List<AlbumInfo>();
        public List<UserInfo> Users = new List<UserInfo>();

        public List<int> GetAllAlbumId()
        {
            return Albums.Select(a => a.AlbumId).ToList();
        }

        public AlbumInfo GetAlbumById(int albumId)
        {
            return Albums.FirstOrDefault(a => a.AlbumId == albumId);
        }

        public UserInfo GetUserById(int userId)
        {
            return Users.FirstOrDefault(u => u.UserId == userId);
        }
    }

    public class AlbumInfo
    {
        public int AlbumId;
        public string AlbumName;
        [XmlArrayItem("Tag")]
        public string[] Tags;
        public int UserIdx;
    }

    public class UserInfo
    {
        public int UserId;
        public DateTime Birthday;
        public int BodyHeight;
        public int BodyWeight;
        public int ChestLine;
        public string City;
        public string Constellation;
        public int HipLine;
        public string HomeTown;
        public string Job;
        public string NickName;
        public string OriginalUserId;
        public string Province;
        public string RealName;
        public string SiteName;
        public int WaistLine;
    }
}
