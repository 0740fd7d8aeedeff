// Stand-in for MahApps.Metro's ThemeManager (the library is not served): only the members ReflexClient
// calls. A theme and an accent are each a ResourceDictionary that ChangeAppStyle merges into the
// application's resources in place of the previous ones; DetectAppStyle reads them back.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace MahApps.Metro
{
    /// <summary>
    /// A theme here holds only WhiteBrush, BlackBrush and GrayBrush3, and an accent only
    /// AccentColor and AccentColorBrush. These are far fewer keys than MahApps's theme and accent
    /// dictionaries, so a style that looks up any other MahApps resource key finds nothing in them.
    /// The theme and accent dictionaries share no key, so the order in which ChangeAppStyle merges
    /// them decides nothing.
    /// </summary>
    public class AppTheme
    {
        public AppTheme(string name, ResourceDictionary resources) { Name = name; Resources = resources; }
        public string Name { get; }
        public ResourceDictionary Resources { get; }
    }

    public class Accent
    {
        public Accent(string name, ResourceDictionary resources) { Name = name; Resources = resources; }
        public string Name { get; }
        public ResourceDictionary Resources { get; }
    }

    public static class ThemeManager
    {
        private static readonly List<AppTheme> _appThemes = new List<AppTheme>
        {
            Theme("BaseLight", Colors.White, Colors.Black),
            Theme("BaseDark", Color.FromRgb(0x25, 0x25, 0x25), Colors.White)
        };

        private static readonly List<Accent> _accents = new List<Accent>
        {
            AccentOf("Red", 0xE5, 0x14, 0x00), AccentOf("Green", 0x60, 0xA9, 0x17), AccentOf("Blue", 0x11, 0x9E, 0xDA),
            AccentOf("Purple", 0x64, 0x59, 0xDF), AccentOf("Orange", 0xFA, 0x68, 0x00), AccentOf("Lime", 0xA4, 0xC4, 0x00),
            AccentOf("Emerald", 0x00, 0x8A, 0x00), AccentOf("Teal", 0x00, 0xAB, 0xA9), AccentOf("Cyan", 0x1B, 0xA1, 0xE2),
            AccentOf("Cobalt", 0x00, 0x50, 0xEF), AccentOf("Indigo", 0x6A, 0x00, 0xFF), AccentOf("Violet", 0xAA, 0x00, 0xFF),
            AccentOf("Pink", 0xF4, 0x72, 0xD0), AccentOf("Magenta", 0xD8, 0x00, 0x73), AccentOf("Crimson", 0xA2, 0x00, 0x25),
            AccentOf("Amber", 0xF0, 0xA3, 0x0A), AccentOf("Yellow", 0xFE, 0xDE, 0x06), AccentOf("Brown", 0x82, 0x5A, 0x2C),
            AccentOf("Olive", 0x6D, 0x87, 0x64), AccentOf("Steel", 0x64, 0x76, 0x87), AccentOf("Mauve", 0x76, 0x60, 0x8A),
            AccentOf("Taupe", 0x87, 0x79, 0x4E), AccentOf("Sienna", 0xA0, 0x52, 0x2D)
        };

        public static IEnumerable<AppTheme> AppThemes => _appThemes;

        public static IEnumerable<Accent> Accents => _accents;

        public static AppTheme GetAppTheme(string appThemeName)
        {
            return _appThemes.FirstOrDefault(t => string.Equals(t.Name, appThemeName, StringComparison.OrdinalIgnoreCase));
        }

        public static Accent GetAccent(string accentName)
        {
            return _accents.FirstOrDefault(a => string.Equals(a.Name, accentName, StringComparison.OrdinalIgnoreCase));
        }

        public static void ChangeAppStyle(Application app, Accent newAccent, AppTheme newTheme)
        {
            if (app == null) throw new ArgumentNullException(nameof(app));
            if (newAccent == null) throw new ArgumentNullException(nameof(newAccent));
            if (newTheme == null) throw new ArgumentNullException(nameof(newTheme));
            var merged = app.Resources.MergedDictionaries;
            foreach (var old in merged.Where(r => _accents.Any(a => a.Resources == r) || _appThemes.Any(t => t.Resources == r)).ToList())
                merged.Remove(old);
            merged.Add(newTheme.Resources);
            merged.Add(newAccent.Resources);
        }

        /// <summary>The theme and accent merged in the application; BaseLight and Blue until one is changed.</summary>
        public static Tuple<AppTheme, Accent> DetectAppStyle(Application app)
        {
            var merged = app?.Resources.MergedDictionaries;
            var theme = merged == null ? null : _appThemes.LastOrDefault(t => merged.Contains(t.Resources));
            var accent = merged == null ? null : _accents.LastOrDefault(a => merged.Contains(a.Resources));
            return Tuple.Create(theme ?? GetAppTheme("BaseLight"), accent ?? GetAccent("Blue"));
        }

        private static AppTheme Theme(string name, Color background, Color text)
        {
            return new AppTheme(name, new ResourceDictionary
            {
                ["WhiteBrush"] = new SolidColorBrush(background),
                ["BlackBrush"] = new SolidColorBrush(text),
                ["GrayBrush3"] = new SolidColorBrush(Color.FromRgb(0xB9, 0xB9, 0xB9))
            });
        }

        private static Accent AccentOf(string name, byte r, byte g, byte b)
        {
            var color = Color.FromRgb(r, g, b);
            return new Accent(name, new ResourceDictionary
            {
                ["AccentColor"] = color,
                ["AccentColorBrush"] = new SolidColorBrush(color)
            });
        }
    }
}
