/*
 * Reads and writes security profiles together with their two child tables, one holding per-field
 * permission levels keyed by table and field number and one holding key/value entries. The
 * constructor builds one adapter per table, and the Fill methods then rewrite each adapter's
 * select text on every call and load rows into a typed dsProfil1. Update pushes a dataset's
 * changes back through the three adapters, always profile first, then fields, then entries. The
 * remaining methods run one-off commands and leave their outcome in the inherited _Result_Count or
 * _Result_Id fields, reporting failures through the inherited error helpers.
 */
using System;
using ReflexClient.Common;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
  public partial class claDataProfil : claDataAccess4
  {
    /// <summary>
    /// Shared by Fill_Liste_Profil, Fill_Detail_Profil and Update; its write commands are built
    /// once here, while its select text is replaced by whichever Fill method runs last.
    /// </summary>
    private CalreVo.Data.claDataAdapter _oSQLAdapter_Profil;

    private CalreVo.Data.claDataAdapter _oSQLAdapter_Profil_Champ;

    private CalreVo.Data.claDataAdapter _oSQLAdapter_Profil_Regis;

    public claDataProfil(byte p_Id_env, claDataBase p_Base)
      : base(p_Id_env, p_Base)
    {
      // These three calls must finish before any Fill or Update, which use the adapter fields
      // without a null check.
      Init_Adapter_Profil();
      Init_Adapter_Profil_Champ();
      Init_Adapter_Profil_Regis();
    }

    private void Init_Adapter_Profil()
    {
      // The typed table is created only to supply column definitions for the parameters and is not
      // kept.
      dsProfil1.crmp_profilDataTable dataTable = new dsProfil1.crmp_profilDataTable();
      _oSQLAdapter_Profil = _oDataObjectProvider.NewDataAdapter();
      _oSQLAdapter_Profil.AddTableMappings(c.ng("\0", 62109));
      _oSQLAdapter_Profil.AddInsertParameter(dataTable.id_profilColumn, false);
      _oSQLAdapter_Profil.AddWriteParameter(dataTable.lib_profilColumn, false);
      _oSQLAdapter_Profil.AddWriteParameter(dataTable.actifColumn, false);
      // id_profil is registered as an insert parameter and again as the where parameter, while
      // lib_profil and actif are registered only as write parameters.
      _oSQLAdapter_Profil.AddWhereParameter(dataTable.id_profilColumn, false);
      // Called last, once every parameter for this adapter has been registered.
      _oSQLAdapter_Profil.BuildWriteCommands();
    }

    private void Init_Adapter_Profil_Champ()
    {
      dsProfil1.crmp_profil_champDataTable dataTable = new dsProfil1.crmp_profil_champDataTable();
      _oSQLAdapter_Profil_Champ = _oDataObjectProvider.NewDataAdapter();
      // Unlike the other two adapters, this mapping takes its name from the typed table's
      // TableName.
      _oSQLAdapter_Profil_Champ.AddTableMappings(dataTable.TableName);
      _oSQLAdapter_Profil_Champ.AddInsertParameter(dataTable.id_profil_champColumn, false);
      _oSQLAdapter_Profil_Champ.AddWriteParameter(dataTable.id_profilColumn, false);
      _oSQLAdapter_Profil_Champ.AddWriteParameter(dataTable.id_tableColumn, false);
      _oSQLAdapter_Profil_Champ.AddWriteParameter(dataTable.num_champColumn, false);
      _oSQLAdapter_Profil_Champ.AddWriteParameter(dataTable.habilitationColumn, false);
      _oSQLAdapter_Profil_Champ.AddWhereParameter(dataTable.id_profil_champColumn, false);
      _oSQLAdapter_Profil_Champ.BuildWriteCommands();
    }

    private void Init_Adapter_Profil_Regis()
    {
      dsProfil1.crmp_profil_regisDataTable dataTable = new dsProfil1.crmp_profil_regisDataTable();
      _oSQLAdapter_Profil_Regis = _oDataObjectProvider.NewDataAdapter();
      _oSQLAdapter_Profil_Regis.AddTableMappings(c.ng("\0", 58414));
      _oSQLAdapter_Profil_Regis.AddInsertParameter(dataTable.id_profil_regisColumn, false);
      _oSQLAdapter_Profil_Regis.AddWriteParameter(dataTable.id_profilColumn, false);
      _oSQLAdapter_Profil_Regis.AddWriteParameter(dataTable.cleColumn, false);
      _oSQLAdapter_Profil_Regis.AddWriteParameter(dataTable.valeurColumn, false);
      _oSQLAdapter_Profil_Regis.AddWhereParameter(dataTable.id_profil_regisColumn, false);
      _oSQLAdapter_Profil_Regis.BuildWriteCommands();
    }

    /// <summary>
    /// Gives every column of a new profile row a value: id 0, an empty label, and active.
    /// </summary>
    public void Init_Row_Profil(dsProfil1.crmp_profilRow p_Row)
    {
      p_Row.id_profil = 0;
      p_Row.lib_profil = "";
      p_Row.actif = true;
    }

    public void Init_Row_Profil_Regis(dsProfil1.crmp_profil_regisRow p_Row)
    {
      p_Row.id_profil_regis = 0;
      p_Row.id_profil = 0;
      p_Row.cle = "";
      // Unlike cle, which is left empty, valeur starts with a preset string rather than "".
      p_Row.valeur = c.ng("\0", 59495);
    }

    public void Init_Row_Profil_Champ(dsProfil1.crmp_profil_champRow p_Row)
    {
      p_Row.id_profil_champ = 0;
      p_Row.id_table = 0;
      p_Row.num_champ = 0;
      p_Row.id_profil = 0;
      p_Row.habilitation = 0;
    }

    /// <summary>
    /// The query is assembled in pieces, and only when p_blnTous is false is an extra clause placed
    /// between the middle and final pieces; a failed fill is reported through f_Throw_Error,
    /// whereas the other methods here use f_Catch_Error.
    /// </summary>
    public bool Fill_Liste_Profil(dsProfil1 ds, bool p_blnTous)
    {
      f_Raz_Result();
      _oSQLAdapter_Profil.SelectText = c.ng("\0", 63093);
      _oSQLAdapter_Profil.SelectText += c.ng("\0", 57693);
      if (!p_blnTous)
      {
        _oSQLAdapter_Profil.SelectText += c.ng("\0", 61215);
      }
      _oSQLAdapter_Profil.SelectText += c.ng("\0", 58781);
      // The table mapping is added again on every call, after the select text is complete.
      _oSQLAdapter_Profil.AddTableMappings(c.ng("\0", 57464));
      if (!_oSQLAdapter_Profil.Fill(ds))
      {
        f_Throw_Error(_oSQLAdapter_Profil.ErrorMsg, _oSQLAdapter_Profil.SelectText, c.ng("\0", 59030), "");
        return false;
      }
      return true;
    }

    /// <summary>
    /// Fills three tables of the same dataset in turn and returns false at the first failed fill,
    /// so the tables loaded before it stay filled; for p_Id_Profil 12 each of the three queries
    /// ends with the same filter piece followed by "12".
    /// </summary>
    public bool Fill_Detail_Profil(ref dsProfil1 p_ds, int p_Id_Profil)
    {
      f_Raz_Result();
      _oSQLAdapter_Profil.SelectText = c.ng("\0", 60492);
      _oSQLAdapter_Profil.SelectText += c.ng("\0", 63705);
      // obj refers to the same adapter, so this line appends to _oSQLAdapter_Profil.SelectText
      // exactly as += would.
      CalreVo.Data.claDataAdapter obj = _oSQLAdapter_Profil;
      obj.SelectText = obj.SelectText + c.ng("\0", 58713) + p_Id_Profil.ToString();
      _oSQLAdapter_Profil.AddTableMappings(c.ng("\0", 58300));
      if (!_oSQLAdapter_Profil.Fill(p_ds))
      {
        f_Catch_Error(_oSQLAdapter_Profil.ErrorMsg, _oSQLAdapter_Profil.SelectText, c.ng("\0", 62661), p_Id_Profil.ToString());
        return false;
      }
      _oSQLAdapter_Profil_Champ.SelectText = c.ng("\0", 60742);
      _oSQLAdapter_Profil_Champ.SelectText += c.ng("\0", 62707);
      _oSQLAdapter_Profil_Champ.SelectText = _oSQLAdapter_Profil_Champ.SelectText + c.ng("\0", 58713) + p_Id_Profil.ToString();
      _oSQLAdapter_Profil_Champ.AddTableMappings(c.ng("\0", 63081));
      if (!_oSQLAdapter_Profil_Champ.Fill(p_ds))
      {
        f_Catch_Error(_oSQLAdapter_Profil_Champ.ErrorMsg, _oSQLAdapter_Profil_Champ.SelectText, c.ng("\0", 60423), p_Id_Profil.ToString());
        return false;
      }
      // Initialise runs on the field table once its rows are loaded and before the entry table is
      // filled.
      p_ds.crmp_profil_champ.Initialise();
      _oSQLAdapter_Profil_Regis.SelectText = c.ng("\0", 60742);
      _oSQLAdapter_Profil_Regis.SelectText += c.ng("\0", 58738);
      _oSQLAdapter_Profil_Regis.SelectText = _oSQLAdapter_Profil_Regis.SelectText + c.ng("\0", 58713) + p_Id_Profil.ToString();
      _oSQLAdapter_Profil_Regis.AddTableMappings(c.ng("\0", 60903));
      if (!_oSQLAdapter_Profil_Regis.Fill(p_ds))
      {
        f_Catch_Error(_oSQLAdapter_Profil_Regis.ErrorMsg, _oSQLAdapter_Profil_Regis.SelectText, c.ng("\0", 59777), p_Id_Profil.ToString());
        return false;
      }
      return true;
    }

    /// <summary>
    /// Returns true only when all three adapters succeed; the first adapter to return false has its
    /// own ErrorMsg reported with its own context, and any exception from any of them goes to the
    /// catch block.
    /// </summary>
    public bool Update(ref dsProfil1 p_ds)
    {
      f_Raz_Result();
      try
      {
        if (_oSQLAdapter_Profil.Update(p_ds))
        {
          if (_oSQLAdapter_Profil_Champ.Update(p_ds))
          {
            if (_oSQLAdapter_Profil_Regis.Update(p_ds))
            {
              return true;
            }
            f_Catch_Error(_oSQLAdapter_Profil_Regis.ErrorMsg, "", c.ng("\0", 59419), "");
            return false;
          }
          f_Catch_Error(_oSQLAdapter_Profil_Champ.ErrorMsg, "", c.ng("\0", 62014), "");
          return false;
        }
        f_Catch_Error(_oSQLAdapter_Profil.ErrorMsg, "", c.ng("\0", 63064), "");
        return false;
      }
      catch (Exception ex)
      {
        f_Catch_Error(ex.Message, "", c.ng("\0", 61995), "");
        return false;
      }
    }

    public bool Remove_Profil_Champ_ByNumChamp(eProfilTable p_id_table, int p_num_champ)
    {
      CalreVo.Data.claDataCommand obj = _oDataObjectProvider.NewDataCommand();
      f_Raz_Result();
      // Convert.ToByte throws OverflowException if the enum's numeric value lies outside 0 to 255;
      // for a table value of 3 and p_num_champ 7 the command carries "3" and then "7" between its
      // pieces.
      obj.CommandText = c.ng("\0", 62176) + Convert.ToByte(p_id_table).ToString() + c.ng("\0", 62644) + p_num_champ.ToString();
      if (!obj.ExecuteNonQuery())
      {
        f_Catch_Error(obj.ErrorMsg, obj.CommandText, c.ng("\0", 58697), p_id_table.ToString() + c.ng("\0", 61816) + p_num_champ.ToString());
        return false;
      }
      // Only this command method records the affected row count.
      _Result_Count = obj.RowCount;
      return true;
    }

    /// <summary>
    /// Succeeds whenever the command executes, whether or not any row matched the id, because
    /// RowCount is not checked.
    /// </summary>
    public bool Desactiver_Profil(int p_id_profil)
    {
      CalreVo.Data.claDataCommand obj = _oDataObjectProvider.NewDataCommand();
      obj.CommandText = c.ng("\0", 63405) + p_id_profil.ToString();
      f_Raz_Result();
      if (!obj.ExecuteNonQuery())
      {
        f_Catch_Error(obj.ErrorMsg, obj.CommandText, c.ng("\0", 63080), p_id_profil.ToString());
        return false;
      }
      return true;
    }

    /// <summary>
    /// Returns -1 when the command fails, 0 when it finds nothing, otherwise the scalar; the (int)
    /// unboxing throws InvalidCastException if the scalar is not boxed as an int.
    /// </summary>
    public int Profil_Associer_User(int p_id_Profil)
    {
      CalreVo.Data.claDataCommand obj = _oDataObjectProvider.NewDataCommand();
      obj.CommandText = c.ng("\0", 59160) + p_id_Profil.ToString();
      f_Raz_Result();
      if (!obj.ExecuteScalar())
      {
        f_Catch_Error(obj.ErrorMsg, obj.CommandText, c.ng("\0", 58239), p_id_Profil.ToString());
        return -1;
      }
      if (!obj.NotFound)
      {
        return (int)obj.Result;
      }
      return 0;
    }

    public bool GetId_ByRegistre(string p_Registre, int p_Id_Profil)
    {
      CalreVo.Data.claDataCommand obj = _oDataObjectProvider.NewDataCommand();
      // p_Registre is lower-cased before SQLvalue_String quotes it, so a null argument throws
      // NullReferenceException here.
      obj.CommandText = c.ng("\0", 57415) + p_Id_Profil.ToString() + c.ng("\0", 63381) + _oDataObjectProvider.SQLvalue_String(p_Registre.ToLower());
      f_Raz_Result();
      if (!obj.ExecuteScalar())
      {
        f_Catch_Error(obj.ErrorMsg, obj.CommandText, c.ng("\0", 62548), p_Id_Profil.ToString());
        return false;
      }
      // Returns false both when the command fails and when no row matches, and only a match sets
      // _Result_Id.
      if (!obj.NotFound)
      {
        _Result_Id = (int)obj.Result;
        return true;
      }
      return false;
    }

    /// <summary>Vrai si un profil porte déjà ce nom (son id dans Result_Id).</summary>
    public bool GetId_ByProfil(string p_lib_profil)
    {
      // UPPER on both sides makes the name match case-insensitive, and TOP 1 with ORDER BY
      // id_profil returns the lowest id when several profiles share the name; the lookup value
      // travels as a typed parameter rather than being spliced into the text.
      return fa_Lire_Id("GetId_ByProfil", p_lib_profil,
        "SELECT TOP 1 id_profil FROM crmp_profil WHERE UPPER(lib_profil) = UPPER(@lib_profil) ORDER BY id_profil",
        ("@lib_profil", eDataType.String, p_lib_profil)) && _Result_Id > 0;
    }
  }
}
