// Missing XML persistence helper of the list exporter's task model (ExportHostModel.ServiceLocator<T>).
using System.IO;
using System.Xml.Serialization;

namespace ExportHostModel
{
    public static class ServiceLocator<T> where T : class
    {
        public static T Deserialize(string path)
        {
            if (!File.Exists(path)) return null;
            try
            {
                using (var stream = File.OpenRead(path))
                    return (T)new XmlSerializer(typeof(T)).Deserialize(stream);
            }
            catch (System.Exception ex)
            {
                Diagnostics.LogProvider.GetInstance().WriteToLog("ServiceLocator", "Deserialize", ex.Message);
                return null;
            }
        }

        public static T Load(string path)
        {
            return Deserialize(path);
        }

        public static T LoadFromFile(string path)
        {
            return Deserialize(path);
        }

        public static void Serialize(T value, string path)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            using (var stream = File.Create(path))
                new XmlSerializer(typeof(T)).Serialize(stream, value);
        }
    }
}
