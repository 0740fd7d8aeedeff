/*
 * Represents an attendee as an e-mail address plus a response, and compares attendees by value.
 * Two attendees are equal only when both fields match, and the hash uses the same two fields. The
 * address is fixed at construction, while the response can be changed later.
 */
using System;

namespace CalreVo.Sync
{
  public class claParticipant
  {
    private string sAdresseEmail;
    private eAgendaReponse eReponse;

    #region PROPRIETES

    public string AdresseEmail
    {
      get
      {
        return sAdresseEmail;
      }
    }

    public eAgendaReponse Reponse
    {
      get
      {
        return eReponse;
      }
      set
      {
        eReponse = value;
      }
    }

    #endregion PROPRIETES

    public claParticipant(string p_adrEmail, eAgendaReponse p_reponse)
    {
      // Rejecting a null address here also keeps GetHashCode from calling a method on null.
      if (string.IsNullOrEmpty(p_adrEmail))
      {
        throw new System.ArgumentNullException("pp.AdrEmNecessaire");
      }

      sAdresseEmail = p_adrEmail;
      eReponse = p_reponse;
    }

    public override bool Equals(object p_obj)
    {
      if (p_obj == null || GetType() != p_obj.GetType())
      {
        return false;
      }

      var p = (claParticipant)p_obj;
      return AdresseEmail == p.AdresseEmail
                && Reponse == p.Reponse;
    }

    public override int GetHashCode()
    {
      // Lets the multiply-add wrap on overflow instead of throwing, even in a checked build.
      unchecked
      {
        int result = 137247625;
        result = result * 714 + AdresseEmail.GetHashCode();
        result = result * 714 + Reponse.GetHashCode();
        return result;
      }
    }
  }
}
