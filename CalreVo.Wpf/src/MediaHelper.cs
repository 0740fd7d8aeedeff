/*
 * Converts System.Drawing images and icons to byte arrays or frozen WPF BitmapImages, and packs
 * WPF colors to and from 32-bit ARGB integers. Each image conversion goes through an in-memory
 * stream that is disposed before the method returns.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Drawing;
using System.IO;

namespace CalreVo.Wpf
{
	public static class MediaHelper
	{
		public static BitmapImage GetBitmapImageFromImage(System.Drawing.Image p_Image)
		{
			BitmapImage image;
			using (MemoryStream memory = new MemoryStream())
			{
				p_Image.Save(memory, System.Drawing.Imaging.ImageFormat.Png);
				// Rewinds after Save so decoding reads the PNG from its first byte.
				memory.Position = 0;
				image = new BitmapImage();
				image.BeginInit();
				// OnLoad decodes everything during EndInit, so the bitmap stays usable after the
				// using block disposes the stream.
				image.CacheOption = BitmapCacheOption.OnLoad;
				image.StreamSource = memory;
				image.EndInit();
				// Freezing makes the bitmap read-only and usable from threads other than the one
				// that created it.
				image.Freeze();
			}
			return image;
		}

		public static BitmapImage GetBitmapImageFromBytes(byte[] p_Bytes)
		{
			BitmapImage image;
			using (MemoryStream memory = new MemoryStream(p_Bytes))
			{
				image = new BitmapImage();
				image.BeginInit();
				image.CacheOption = BitmapCacheOption.OnLoad;
				image.StreamSource = memory;
				image.EndInit();
				image.Freeze();
			}
			return image;
		}

		public static byte[] GetBytesFromImage(System.Drawing.Image p_Image)
		{
			byte[] bytes;
			using (MemoryStream memory = new MemoryStream())
			{
				p_Image.Save(memory, System.Drawing.Imaging.ImageFormat.Png);
				bytes = memory.ToArray();
			}
			return bytes;
		}

		public static byte[] GetBytesFromIcon(Icon p_Icon)
		{
			byte[] bytes;
			using (MemoryStream memory = new MemoryStream())
			{
				p_Icon.Save(memory);
				bytes = memory.ToArray();
			}
			return bytes;
		}



		public static System.Windows.Media.Color GetColorFromArgb(int value)
		{
			// On a little-endian machine, 0xFF112233 yields bytes 33,22,11,FF, giving A=FF, R=11,
			// G=22, B=33.
			var map = BitConverter.GetBytes(value);
			return System.Windows.Media.Color.FromArgb(map[3], map[2], map[1], map[0]);
		}

		public static int GetArgbFromColor(System.Windows.Media.Color color)
		{
			// Reverses GetColorFromArgb: the byte order B, G, R, A rebuilds the same integer on
			// the same machine.
			return BitConverter.ToInt32(new[] { color.B, color.G, color.R, color.A }, 0);
		}
	}
}
