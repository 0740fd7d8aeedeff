/*
 * Recovers plain strings by XOR with a 16-byte key that the KeyStore singleton reads once from an
 * embedded resource of this assembly. The resource name comes from daj, which XORs each character
 * of a fixed string with 129.
 */
using System.IO;
using System.Reflection;

internal sealed class k
{
	public static string dai(string text, int seed)
	{
		return k.KeyStore.Instance.Decode(text, seed);
	}

	public static string daj()
	{
		char[] chars = "ÉÇÛòÒ".ToCharArray();
		for (int index = chars.Length - 1; index >= 0; index--)
		{
			chars[index] = (char)(chars[index] ^ 129);
		}
		return new string(chars);
	}

	private sealed class KeyStore
	{
		private static readonly k.NameProvider resourceName;

		public static readonly k.KeyStore Instance;

		private byte[] key;

		static KeyStore()
		{
			KeyStore.resourceName = new k.NameProvider(k.daj);
			KeyStore.Instance = new KeyStore();
		}

		private KeyStore()
		{
			Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(KeyStore.resourceName());
			if (stream != null)
			{
				this.key = new byte[16];
				stream.Read(this.key, 0, this.key.Length);
			}
		}

		public string Decode(string text, int seed)
		{
			char[] chars = text.ToCharArray();
			for (int index = chars.Length - 1; index >= 0; index--)
			{
				// seed & 15 picks the key byte, which is then ORed with seed, so seed 18 uses
				// key[2] | 18 for every character.
				chars[index] = (char)(chars[index] ^ (this.key[seed & 15] | seed));
			}
			return new string(chars);
		}
	}

	private delegate string NameProvider();
}
