/*
 * Rewrites appSettings values in an XML config file and saves it back to the same path. Each
 * dictionary key picks the add element whose key attribute matches, and that element's value
 * attribute is replaced with the dictionary value. The nested enum tells an install apart from an
 * upgrade.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Xml;
namespace SELDEVEX.Installer
{
    public class Installer
    {
        public static void ModifyConfigSetting(Dictionary<string, string> ConfigSettings, string Environment, string FilePath)
        {
            XmlDocument configXmlDoc = new XmlDocument();
            // With no resolver, loading the file doesn't fetch external DTDs or entities.
            configXmlDoc.XmlResolver = null;

            string ConfigFilePath = FilePath;

            configXmlDoc.Load(ConfigFilePath);

            XmlNamespaceManager nsmgr = new XmlNamespaceManager(new NameTable());

            nsmgr.AddNamespace("ns", "http://schemas.microsoft.com/.NetConfiguration/v4.0");

            foreach (KeyValuePair<string, string> setting in ConfigSettings)
            {
                string xmlPath = "/configuration/appSettings/add[@key='" + setting.Key + "']";

                // If no add element has this key, SelectSingleNode returns null and this line
                // throws before the save, so the file on disk stays unchanged. An element without
                // a value attribute throws the same way.
                configXmlDoc.SelectSingleNode(xmlPath, nsmgr).Attributes["value"].Value = setting.Value;
            }

            configXmlDoc.Save(ConfigFilePath);
        }

        public enum InstallerType
        {
            Install = 0,
            Upgrade = 1
        }
    }
}
