/*
 * Builds the list of UI languages the application offers. English always comes first, followed by
 * one entry for each subfolder of the base directory that holds a satellite resources DLL named
 * after the running assembly. Each entry pairs a code with a display name. The display name comes
 * from a fixed table for a few codes and from CultureInfo for all others.
 */
namespace CalreVo.Wpf
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;

    public class vswLocalisation
    {
        public static List<KeyValuePair<string, string>> GetLanguageList()
        {
            // The friendly name is cut at its first dot, so a name such as "App.exe" gives
            // "App.resources.dll".
            string targetDll = AppDomain.CurrentDomain.FriendlyName.Remove(AppDomain.CurrentDomain.FriendlyName.IndexOf(".")) + ".resources.dll";
            var directories = Directory.GetDirectories(AppDomain.CurrentDomain.BaseDirectory);
            var list = new List<KeyValuePair<string, string>>();
            // English is added without any folder check, so an "en" folder holding the DLL would
            // produce a second English entry.
            list.Add(new KeyValuePair<string, string>("en", GetLanguageName("en")));
            for (int i = 0; i < directories.Length; i++)
            {
                string strPath = directories[i];
                bool bIsLexDir = !File.Exists(strPath + "\\" + targetDll);
                if (!bIsLexDir)
                {
                    // The folder name itself becomes the language code that is passed to
                    // GetLanguageName.
                    string name = Path.GetFileName(strPath);
                    list.Add(new KeyValuePair<string, string>(name, GetLanguageName(name)));
                }
            }

            return list;
        }

        public static string GetLanguageName(string p_Code)
        {
            string name;
            if (p_Code == "en")
            {
                name = "English";
            }
            else if (p_Code == "de")
            {
                name = "Deutsch";
            }
            else if (p_Code == "cn")
            {
                name = "简体中文";
            }
            else if (p_Code == "pt")
            {
                name = "Português";
            }
            else if (p_Code == "es")
            {
                name = "Español";
            }
            else
            {
                try
                {
                    // If the CultureInfo constructor throws for an unrecognised code, the catch
                    // below shows the raw code instead, so "xx" would be listed as "xx".
                    name = new CultureInfo(p_Code).DisplayName;
                }
                catch
                {
                    name = p_Code;
                }
            }
            return name;
        }
    }
}
