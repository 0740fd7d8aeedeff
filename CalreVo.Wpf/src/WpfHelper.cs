using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Drawing;
using System.Windows.Media;
using System.Windows.Threading;
using System.Windows.Media.Animation;
using System.Windows.Input;

namespace CalreVo.Wpf
{
    public static class WpfHelper
    {
        //----------------------------------------------
        public static WindowCollection GetOpenWindows()
        {
            return Application.Current.Dispatcher.Invoke(() =>
            {
                if (Application.Current == null)
                {
                    return new WindowCollection();
                }

                try
                {
                    return Application.Current.Windows;
                }
                catch
                {
                    return new WindowCollection();
                }
            });
        }

        //----------------------------------------------
        public static bool ContainsWindow<T>(WindowCollection p_col)
        {
            return p_col.OfType<T>().Count() > 0;
        }

        //----------------------------------------------
        /*!
         * \brief   Trouve le parent de la bonne classe, dans l'arbre visuel.
         * \param   child   Le controle duquel partir
         */
        public static T FindParent<T>(DependencyObject child) where T : DependencyObject
        {
            //get parent item
            DependencyObject parentObject = System.Windows.Media.VisualTreeHelper.GetParent(child);

            //we've reached the end of the tree
            if (parentObject == null) return null;

            //check if the parent matches the type we're looking for
            T parent = parentObject as T;
            if (parent != null)
                return parent;
            else
                return FindParent<T>(parentObject);
        }

        //----------------------------------------------
        /*!
        * \brief   Permet d'obtenir le conteneur parent d'un element, quel que soit son type.
        * \param   child   Element dont on cherche le parent.
        * \retval  Objet ou NULL si pas de parent.
        */
        public static DependencyObject GetParentObject(DependencyObject child)
        {
            if (child == null) return null;

            //handle content elements separately
            ContentElement contentElement = child as ContentElement;
            if (contentElement != null)
            {
                DependencyObject parent = ContentOperations.GetParent(contentElement);
                if (parent != null) return parent;

                FrameworkContentElement fce = contentElement as FrameworkContentElement;
                return fce != null ? fce.Parent : null;
            }

            //also try searching for normal parent
            return System.Windows.Media.VisualTreeHelper.GetParent(child);
        }

        //----------------------------------------------
        /*!
         * \brief		Permet de naviguer dans l'arbre des controles a la recherche d'un type precis.
         * \param[in]	parent	Un controle parent dans lequel on cherche un type de controle.
         * \param[out]	retval  Tous les controles du type specifie.
         */
        public static IEnumerable<T> FindChildren<T>(DependencyObject parent) where T : DependencyObject
        {
            //confirm parent is valid. 
            if (parent != null)
            {
                int count = System.Windows.Media.VisualTreeHelper.GetChildrenCount(parent);
                for (int i = 0; i < count; i++)
                {
                    DependencyObject child = System.Windows.Media.VisualTreeHelper.GetChild(parent, i);
                    if (child != null && child is T)
                    {
                        yield return (T)child;
                    }

                    foreach (T childOfChild in FindChildren<T>(child))
                    {
                        yield return childOfChild;
                    }
                }
            }
        }

        //----------------------------------------------
        /// <summary>
        /// Convert a windows point in a drawing point
        /// </summary>
        /// <param name="p_windows_point">The windows point to convert</param>
        /// <returns>A Drawing.Point</returns>
        public static System.Drawing.Point ConvertToDrawingPoint(System.Windows.Point p_windows_point)
        {
            return new System.Drawing.Point((int)p_windows_point.X, (int)p_windows_point.Y);
        }

        //----------------------------------------------
        /*!
         * \brief Conversion d'un rectangle de Forms en Rect pour une utilisation dans WPF
         */
        public static System.Windows.Rect ConvertToRect(System.Drawing.Rectangle value)
        {
            return new System.Windows.Rect()
            {
                X = value.X
                ,
                Y = value.Y
                ,
                Width = value.Width
                ,
                Height = value.Height
            };
        }

        //----------------------------------------------
        // Permet d'obtenir la position de l'element par rapport a la form principale
        public static System.Windows.Point GetLocation(System.Windows.Controls.Control p_element, System.Windows.Controls.Control p_parent)
        {
            return p_element.TranslatePoint(new System.Windows.Point(), p_parent);
        }

        //----------------------------------------------
        // Converti la valeur en index pour le slider
        public static int Convert_Value_To_Slider_Index(int p_value, int[] p_array)
        {
            if (p_value >= p_array[p_array.Count() - 1]) return p_array.Count() - 1;

            int l_find = p_array.FirstOrDefault(z => z >= p_value);
            int ret = Array.IndexOf(p_array, l_find);
            if (ret <= -1) return 0;
            return ret;
        }

        //----------------------------------------------
        // Converti l'index en valeur
        public static int Convert_Slider_Index_To_Value(int p_idx, int[] p_array)
        {
            if (p_idx < 0) { p_idx = 0; }
            if (p_idx >= p_array.Count()) { p_idx = p_array.Count() - 1; }
            return p_array[p_idx];
        }

        //----------------------------------------------
        // Affiche un message d'erreur avec un titre particulier
        public static void Afficher_Message(string p_msg, string p_title, MessageBoxImage p_image)
        {
            Application.Current.Dispatcher.Invoke(() => MessageBox.Show(p_msg, p_title, MessageBoxButton.OK, p_image));
        }

        //----------------------------------------------
        // Mettre le curseur en attente (souris)
        public static void Afficher_Curseur_Attente()
        {
            Application.Current.Dispatcher.Invoke(() => Mouse.OverrideCursor = Cursors.Wait);
        }

        //----------------------------------------------
        public static void Afficher_Curseur_Normal()
        {
            Application.Current.Dispatcher.Invoke(() => Mouse.OverrideCursor = null);
        }
    }
}
