/*
 * Bundles the outcome of an operation: a numeric code, a level, a finesse value, a message and a
 * boolean CV. The constructor fills code and level with -999, the message with an empty string and
 * CV with false.
 */
using System;

namespace ReflexClient
{
    class claCodeRetour
    {
        private int _code;
        private int _level;
        private int _finesse;
        private string _message;
        private Boolean _CV;

        /// <summary>
        /// finesse is not set here, so it keeps the int default of 0, unlike the -999 given to code
        /// and level.
        /// </summary>
        public claCodeRetour()
        {
            this.code = -999;
            this.level = -999;
            this.message = string.Empty;
            this.CV = false;
        }

        public int code
        {
            get { return this._code; }
            set { this._code = value; }
        }

        public int level
        {
            get { return this._level; }
            set { this._level = value; }
        }

        public int finesse
        {
            get { return this._finesse; }
            set { this._finesse = value; }
        }

        public string message
        {
            get { return this._message; }
            set { this._message = value; }
        }

        public Boolean CV
        {
            get { return this._CV; }
            set { this._CV = value; }
        }

    }
}
