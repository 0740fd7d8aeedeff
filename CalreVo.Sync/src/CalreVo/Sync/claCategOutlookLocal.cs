/*
 * Holds two value records for a local Outlook setup: a mail account, known by its address and an
 * optional mailbox id, and a category that pairs a name with an Outlook colour and an event type.
 * Each object's values are set once in its constructor and are read-only afterwards.
 */
using System;
using System.Diagnostics.Contracts;
using Microsoft.Office.Interop.Outlook;

namespace CalreVo.Sync
{
  namespace Outlook_Local
  {
    public class claCompteMailOutlook
    {
      private string sIdMailbox;
      private string sAdrEmail;

      #region PROPRIETES
      public string IdMailbox
      {
        [Pure]
        get
        {
          return sIdMailbox;
        }
      }

      public string AdrEmail
      {
        [Pure]
        get
        {
          return sAdrEmail;
        }
      }
      #endregion

      /// <summary>
      /// The mailbox id is optional and stays null when it is left out. Both arguments are stored
      /// exactly as passed.
      /// </summary>
      public claCompteMailOutlook(string p_adrEmail, string p_idMailbox = null)
      {
        if (String.IsNullOrEmpty(p_adrEmail))
        {
          new System.ArgumentNullException("lo.AdrEmailCal");
        }

        sAdrEmail = p_adrEmail;
        sIdMailbox = p_idMailbox;
      }
    }

    public class claCategOutlookLocal
    {
      private string sNomCateg;
      private OlCategoryColor eCouleurOutlook;
      eTypeEvt eTypeEvtRfx;

      #region PROPRIETES

      public string NomCateg
      {
        [Pure]
        get
        {
          return sNomCateg;
        }
        private set
        {
          sNomCateg = value;
        }
      }

      public OlCategoryColor CouleurOutlook
      {
        [Pure]
        get
        {
          return eCouleurOutlook;
        }
        private set
        {
          eCouleurOutlook = value;
        }
      }

      public eTypeEvt TypeEvtRfx
      {
        [Pure]
        get
        {
          return eTypeEvtRfx;
        }
        private set
        {
          eTypeEvtRfx = value;
        }
      }

      #endregion



      public claCategOutlookLocal(string p_nomCateg, OlCategoryColor p_couleurOutlook, eTypeEvt p_typeEvtRfx)
      {
        // A null name and an empty name both raise ArgumentNullException, so every category has a
        // non-empty name. The colour and event type are not checked.
        if (string.IsNullOrEmpty(p_nomCateg))
        {
          throw new ArgumentNullException("lo.CategEvtOutlook");
        }

        NomCateg = p_nomCateg;
        TypeEvtRfx = p_typeEvtRfx;
        CouleurOutlook = p_couleurOutlook;
      }
    }
  }
}
