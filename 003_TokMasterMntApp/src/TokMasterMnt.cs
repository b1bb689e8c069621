/*
 * Holds the per-form shared area for customer master maintenance, in two classes with identical
 * members. Each class keeps one customer master and one employee master in private fields.
 * TokMasterMnt.Common exposes them read-write, which is how OpenALcl stores the objects, and every
 * item-level Common interface gets the same field read-only through an explicit implementation.
 * Any item that asks its interface for a master therefore receives exactly the instance the app
 * created, or null before it was set.
 */
using LansaTix.WorkFrame;

namespace TokMasterMntApp
{
    /// <summary>得意先マスタ保守アプリケーションの共用領域クラス</summary>
    internal class TokMasterMntJcCommon : LansaTix.WorkFrame.CommonBase, Hanbai.Item.従業員コード.Common, Hanbai.Item.従業員氏名.Common, TokMasterMnt.Common, Hanbai.Item.ランク.Common, Hanbai.Item.得意先コード.Common, Hanbai.Item.得意先名称.Common, Hanbai.Item.得意先名称カナ.Common, Hanbai.Item.支払日.Common, Hanbai.Item.支払月区分.Common, Hanbai.Item.税期間区分.Common, Hanbai.Item.税端数処理区分.Common, Hanbai.Item.税端数桁区分.Common, Hanbai.Item.締日.Common, TokMasterMnt_得意先コード.Common
    {


        /// <summary>
        /// Single store behind both the public property and every employee-facing item interface;
        /// it stays null until something assigns 従業員マスタ.
        /// </summary>
        private Hanbai.従業員マスタ pv_従業員マスタ;
        /// <summary>親フォームから引き継いだ従業員マスタを返す。</summary>
        /// <returns>従業員マスタ</returns>
        public Hanbai.従業員マスタ 従業員マスタ
        {
            get
            {
                return (pv_従業員マスタ);
            }

            // The only writer. Assigning here changes what the 従業員コード and 従業員氏名 items see at once,
            // since they read this field through 従業員マスタReadOnly.
            set
            {
                pv_従業員マスタ = value;
            }
        }
        /// <summary>親フォームから引き継いだ従業員マスタを返す。(読み取り専用)</summary>
        /// <returns>従業員マスタ</returns>
        internal Hanbai.従業員マスタ 従業員マスタReadOnly
        {
            get
            {
                return (pv_従業員マスタ);
            }
        }

        #region 従業員マスタ


        /// <summary>
        /// Explicit implementations: these getters are reachable only through the item interface
        /// type, and that interface offers no setter, so items cannot replace the shared object.
        /// </summary>
        Hanbai.従業員マスタ Hanbai.Item.従業員コード.Common.従業員マスタ { get { return 従業員マスタReadOnly; } }
        Hanbai.従業員マスタ Hanbai.Item.従業員氏名.Common.従業員マスタ { get { return 従業員マスタReadOnly; } }


        #endregion

        /// <summary>
        /// Same pattern for the customer master: one field serves TokMasterMnt.Common read-write
        /// and eleven item interfaces read-only.
        /// </summary>
        private Hanbai.得意先マスタ pv_得意先マスタ;
        /// <summary>親フォームで取得した得意先マスタを返す。</summary>
        /// <returns>得意先マスタ</returns>
        public Hanbai.得意先マスタ 得意先マスタ
        {
            get
            {
                return (pv_得意先マスタ);
            }

            set
            {
                pv_得意先マスタ = value;
            }
        }
        /// <summary>親フォームで取得した得意先マスタを返す。(読み込み専用)</summary>
        /// <returns>得意先マスタ</returns>
        internal Hanbai.得意先マスタ 得意先マスタReadOnly
        {
            get
            {
                return (pv_得意先マスタ);
            }
        }

        #region 得意先マスタ


        /// <summary>
        /// Eleven item interfaces, including the main key item TokMasterMnt_得意先コード, read the
        /// customer master here. A new customer item needs its Common interface added to the class
        /// list and a line here.
        /// </summary>
        Hanbai.得意先マスタ Hanbai.Item.ランク.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.得意先コード.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.得意先名称.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.得意先名称カナ.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.支払日.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.支払月区分.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.税期間区分.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.税端数処理区分.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.税端数桁区分.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.締日.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ TokMasterMnt_得意先コード.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }


        #endregion

        /// <summary>
        /// Only passes the form base to CommonBase; both masters start null.
        /// </summary>
        internal TokMasterMntJcCommon(LansaTix.WorkFrame.FormBase pm_fB) : base(pm_fB)
        {
        }
    }


    /// <summary>得意先マスタ保守の非オブジェクト指向化された共用クラス</summary>
    internal class TokMasterMntLclCommon : LansaTix.WorkFrame.CommonBase, Hanbai.Item.従業員コード.Common, Hanbai.Item.従業員氏名.Common, TokMasterMnt.Common, Hanbai.Item.ランク.Common, Hanbai.Item.得意先コード.Common, Hanbai.Item.得意先名称.Common, Hanbai.Item.得意先名称カナ.Common, Hanbai.Item.支払日.Common, Hanbai.Item.支払月区分.Common, Hanbai.Item.税期間区分.Common, Hanbai.Item.税端数処理区分.Common, Hanbai.Item.税端数桁区分.Common, Hanbai.Item.締日.Common, TokMasterMnt_得意先コード.Common
    {

        /// <summary>
        /// Member for member the same as TokMasterMntJcCommon. A change made there and not here
        /// leaves the two shared areas behaving differently.
        /// </summary>
        private Hanbai.従業員マスタ pv_従業員マスタ;
        /// <summary>独立業務データオブジェクト「従業員マスタ」を取得する。</summary>
        /// <returns>従業員マスタを返す。</returns>
        public Hanbai.従業員マスタ 従業員マスタ
        {
            get
            {
                return (pv_従業員マスタ);
            }

            set
            {
                pv_従業員マスタ = value;
            }
        }
        /// <summary>独立業務データオブジェクト「従業員マスタ」を取得する。(読込専用)</summary>
        /// <returns>従業員マスタを返す。</returns>
        internal Hanbai.従業員マスタ 従業員マスタReadOnly
        {
            get
            {
                return (pv_従業員マスタ);
            }
        }

        #region 従業員マスタ


        Hanbai.従業員マスタ Hanbai.Item.従業員コード.Common.従業員マスタ { get { return 従業員マスタReadOnly; } }
        Hanbai.従業員マスタ Hanbai.Item.従業員氏名.Common.従業員マスタ { get { return 従業員マスタReadOnly; } }


        #endregion

        private Hanbai.得意先マスタ pv_得意先マスタ;
        /// <summary>独立業務データオブジェクト「得意先マスタ」を取得する。</summary>
        /// <returns>得意先マスタを返す。</returns>
        public Hanbai.得意先マスタ 得意先マスタ
        {
            get
            {
                return (pv_得意先マスタ);
            }

            // Setting this is the only way the items below see a customer master; OpenALcl does
            // it.
            set
            {
                pv_得意先マスタ = value;
            }
        }
        /// <summary>独立業務データオブジェクト「得意先マスタ」を取得する。(読込専用)</summary>
        /// <returns>得意先マスタを返す。</returns>
        internal Hanbai.得意先マスタ 得意先マスタReadOnly
        {
            get
            {
                return (pv_得意先マスタ);
            }
        }

        #region 得意先マスタ


        /// <summary>
        /// Read-only views for the eleven customer items, matching TokMasterMntJcCommon.
        /// </summary>
        Hanbai.得意先マスタ Hanbai.Item.ランク.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.得意先コード.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.得意先名称.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.得意先名称カナ.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.支払日.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.支払月区分.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.税期間区分.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.税端数処理区分.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.税端数桁区分.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ Hanbai.Item.締日.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }
        Hanbai.得意先マスタ TokMasterMnt_得意先コード.Common.得意先マスタ { get { return 得意先マスタReadOnly; } }


        #endregion

        /// <summary>
        /// Same constructor as the other class; neither master is created here.
        /// </summary>
        internal TokMasterMntLclCommon(LansaTix.WorkFrame.FormBase pm_fB) : base(pm_fB)
        {
        }
    }

}
