using System;

using ReflexClient.Common;

namespace ReflexClient.Controles.Cube
{
  #region ------------------- vswCubeKey -------------------

  public partial class vswCubeKey : ICloneable
  {
    /// <summary>
    /// Référence continue au groupe auquel la clé appartient
    /// </summary>
    private vswCubeHeaderGroup m_Group;
    /// <summary>
    /// Code
    /// </summary>
    private string m_Code;
    /// <summary>
    /// Libellé
    /// </summary>
    private string m_Text;
    /// <summary>
    /// Générique que l'on se permet le droit de modifier sur le fichier, contrairement à
    /// celui propre à une colonne que lui reste protégé
    /// </summary>
    private string m_GenericText;

    /// <summary>
    /// Référence continue au groupe auquel la clé appartient
    /// </summary>
    public vswCubeHeaderGroup Group {set{ m_Group = value; } get{ return m_Group; }}
    /// <summary>
    /// Code
    /// </summary>
    public string Code {set{ m_Code = value; } get{ return m_Code; }}
    /// <summary>
    /// Libellé
    /// </summary>
    public string Text {set{ m_Text = value; } get{ return m_Text; }}
    /// <summary>
    /// Générique que l'on se permet le droit de modifier sur le fichier, contrairement à
    /// celui propre à une colonne que lui reste protégé
    /// </summary>
    public string GenericText {set{ m_GenericText = value; } get{ return string.IsNullOrEmpty(m_GenericText) ? m_Text: m_GenericText; }}

    public string CondensedText => m_Text.Replace( "\t", "|" ).Replace( "ç", "|" );

    /// <summary>
    /// Constructeur par défaut
    /// </summary>
    public vswCubeKey() { m_Group = null; m_Code = ""; m_GenericText = ""; m_Text = ""; }

    /// <summary>
    /// Constructeur avec référence de groupe de colonne
    /// </summary>
    public vswCubeKey( vswCubeHeaderGroup p_Group ) { m_Group = p_Group; m_Code = ""; m_GenericText = ""; m_Text = ""; }
    /// <summary>
    /// Constructeur simple
    /// </summary>
    public vswCubeKey(string p_Code, string p_Text)
    {
      m_Group = null;
      m_Text = p_Text;
      m_Code = p_Code;
    }

    public virtual void Copy(vswCubeKey p_Source)
    {
      m_Group = p_Source.Group;
      m_Code = p_Source.Code;
      m_Text = p_Source.Text;
      m_GenericText = p_Source.m_GenericText;
    }

    public virtual object Clone()
    {
      vswCubeKey l_Cle = new vswCubeKey();

      l_Cle.Copy(this);

      return l_Cle;
    }

    /// <summary>
    /// Méthode donnant le libellé d'une clé dans un contexte donné.
    /// </summary>
    /// <param name="p_TitleDisplay">Mode d'affichage du titre, forcé à "vide" pour un
    /// niveau calculé. Si "les deux", affichage du code et du libellé de la clé.</param>
    private string m_GetLabel(eCubeTitleDisplay p_TitleDisplay, bool p_Flag_DisplayFieldName)
    {
      string l_Res = "";

      if(this.m_Group != null && this.m_Group.Header.IsLevelCalc)
        p_TitleDisplay = eCubeTitleDisplay.Empty;

      if(p_TitleDisplay == eCubeTitleDisplay.Empty)
      {
        if(this.m_Text.Length == 0)
        {
          if(p_Flag_DisplayFieldName)
            return "[" + this.m_Code + "]";

          if(this.m_Code == "Somme")
            return l_Res;

          return this.m_Code;
        }

        else return this.m_Text;
      }

      else if(p_TitleDisplay == eCubeTitleDisplay.Both)
      {
        return "[" + this.m_Code + "] " + this.m_Text;
      }

      else if(p_TitleDisplay == eCubeTitleDisplay.Inverted)
      {
        return this.m_Text + " [" + this.m_Code + "]";
      }

      return this.m_Code;
    }

    public string GetLabel()
    {
      return this.GetLabel(eCubeTitleDisplay.Empty, false, "\n");
    }

    /// <summary>
    /// Méthode donnant le libellé d'une clé dans un contexte donné.
    /// </summary>
    /// <param name="p_TitleDisplay">Mode d'affichage du titre, forcé à "vide" pour un
    /// niveau calculé. Si "les deux", affichage du code et du libellé de la clé.</param>
    public string GetLabel(eCubeTitleDisplay p_TitleDisplay, bool p_Flag_DisplayFieldName, string p_Caractere_Saut_Ligne) => this.m_GetLabel(p_TitleDisplay, p_Flag_DisplayFieldName).Replace("ç", p_Caractere_Saut_Ligne).Replace("\t", p_Caractere_Saut_Ligne);
    /// <summary>Libellé avec les sauts de ligne par défaut.</summary>
    public string GetLabel(eCubeTitleDisplay p_TitleDisplay, bool p_Flag_DisplayFieldName) => this.GetLabel(p_TitleDisplay, p_Flag_DisplayFieldName, "\n");
    /// <summary>
    /// Segment p_Index du libellé ; pour le dernier niveau découpé (p_IsLast), ce segment et les
    /// suivants, séparés par p_Caractere_Saut_Ligne.
    /// </summary>
    public string GetLabelSegment(eCubeTitleDisplay p_TitleDisplay, bool p_Flag_DisplayFieldName, string p_Caractere_Saut_Ligne, int p_Index, bool p_IsLast)
    {
      string[] l_Segments = this.GetLabelSegmentTab(p_TitleDisplay, p_Flag_DisplayFieldName);
      if (p_Index < 0 || p_Index > l_Segments.GetUpperBound(0)) return "";
      if (!p_IsLast) return l_Segments[p_Index].Replace("\t", p_Caractere_Saut_Ligne);
      return string.Join(p_Caractere_Saut_Ligne, l_Segments, p_Index, l_Segments.Length - p_Index).Replace("\t", p_Caractere_Saut_Ligne);
    }
    /// <summary>
    /// Méthode retournant un tableau résultat des branches d'un même libelé d'une clé
    /// </summary>
    public string[] GetTextSegments() => this.m_Text.Split(new[] {"\t" }, StringSplitOptions.None);
    /// <summary>
    /// Méthode retournant un tableau résultat des branches d'un même libelé d'une clé
    /// </summary>
    public string[] GetLabelSegmentTab(eCubeTitleDisplay p_TitleDisplay, bool p_Flag_DisplayFieldName) => this.m_GetLabel(p_TitleDisplay, p_Flag_DisplayFieldName).Split(new[] {"ç"}, StringSplitOptions.None);
    /// <summary>
    /// Méthode pour créér un nouveau libellé à partir des deux premières branches
    /// </summary>
    public void Paste2FirstSegments()
    {
      string[] l_Tab_Segments = this.GetTextSegments();

      if(l_Tab_Segments.Length > 1)
      {
        m_Text = l_Tab_Segments[0] + "ç" + l_Tab_Segments[1];

        if(l_Tab_Segments.Length > 2)
        for(int i = 2; i <= l_Tab_Segments.GetUpperBound(0); i++)
          this.m_Text += "\t" + l_Tab_Segments[i];
      }
    }
    /// <summary>
    /// Méthode construisant le libellé de la clé à partir du texte et des compléments
    /// </summary>
    public void BuildText(string p_UpFieldName, string p_Code, vswCubeCalc p_Calc, string p_Text, string[] p_tab_TextAfter)
    {
      this.m_GenericText = p_Text;
      this.m_Text = p_Text;

      if(this.m_Group == null)
        return;

      if(this.m_Group.Header.Axis == null)
        return;

      if(p_tab_TextAfter.Length == 0)
        return;

      for(int i = 0; i <= p_tab_TextAfter.GetUpperBound(0); i++)
      {
        if(p_tab_TextAfter[i].Length <= 0)
          continue;

        if(this.m_Group.Header.Axis.Dimension == eCubeDimension.Measure)
        {
          m_Text += "ç" + p_tab_TextAfter[i];
          m_GenericText += "ç" + p_tab_TextAfter[i];
        }
        else
        {
          m_Text += "ç" + p_tab_TextAfter[i];
          m_GenericText += "ç" + p_tab_TextAfter[i];
        }
      }
    }
  }

  #endregion

}
