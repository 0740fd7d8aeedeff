/*
 * Members shared by the agenda and contact sync sources, since both interfaces extend this one.
 */
namespace CalreVo.Sync
{
	public interface ISourceSync
	{
		string AdrEmailSync { get; }

		bool EnableTraceMode { get; set; }

		string MsgLog { get; }

		bool LiaisonEstDistante { get; }

		bool SeConnecter(bool p_estModeInteractif);

		void RevoquerAccesCompte();
	}
}
