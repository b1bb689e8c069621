/*
 * Checks the customer code key entered on the maintenance form. The check method returns 0 for an
 * empty code and applies a format check only in insert mode. It then fetches the record through
 * the shared customer master and returns CheckExist's result. Any exception in those steps becomes
 * 999.
 */
using System;
using LansaTix.WorkFrame;

namespace TokMasterMntApp
{
    /// <summary>得意先コードのメインキー項目クラス</summary>
    /// <remarks>得意先コードの特殊処理を記述する</remarks>
    public class TokMasterMnt_得意先コード : SyveTec.MainKeyItem
    {
        /// <summary>得意先コードの書式が正しくない時のエラーコード。</summary>
        public const int TOKCODE_FORMAT_ERROR = 10110;

        /// <summary>このクラスの共用領域を示すインターフェース。</summary>
        public interface Common
        {
            Hanbai.得意先マスタ 得意先マスタ { get; }
        }
        /// <summary>得意先マスタ保守の得意先コードのチェックメソッド。</summary>
        /// <param name="FB">このフォームのフォームベース。</param>
        /// <param name="得意先コード">得意先マスターデータ取得のキー。</param>
        /// <returns>エラーコード。正常時は0。</returns>
        /// <remarks>個別アプリケーションの形式チェック、独立業務データオブジェクトの取得を行う。</remarks>
        public int TokMasterMnt_得意先コード_Check(LansaTix.WorkFrame.FormBase FB, string 得意先コード)
        {
            TokMasterMnt_得意先コード.Common fbcm = (TokMasterMnt_得意先コード.Common)((LansaTix.WorkFrame.FormSuper)FB).getCommon(); // FBの共用領域を参照

            Hanbai.得意先マスタ jrm_tok = fbcm.得意先マスタ;

            // A null code throws here, before the try, so it is not mapped to 999.
            if (得意先コード.Length == 0) return 0; // データが入力されてなければ、取得しない

            int ret;
            try
            {
                // Existing codes are looked up as typed; the format rule applies only to new ones.
                if (((LansaTix.WorkFrame.FormSuper)FB).Mode == FormMode.MD_INSERT)
                {
                    // 追加モードの場合は形式チェックを行う
                    int chkRet = CheckTokCodeFormat(得意先コード);
                    if (chkRet != 0)
                    {
                        return chkRet;
                    }
                }

                ret = CheckExist(FB, jrm_tok.FetchQuick(得意先コード));

            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.ToString());
                ret = 999;
            }
            return ret;
        }

        /// <summary>
        /// 得意先コードの書式チェックを行う。
        /// </summary>
        /// <param name="得意先コード">チェック対象の得意先コード</param>
        /// <returns>問題なければ0、問題のあった場合はエラーコード</returns>
        private int CheckTokCodeFormat(String 得意先コード)
        {
            int ret = 0;

            // Example: "A1234567" passes; "a1234567" fails on the first letter, "A123456" on
            // length, and "AB234567" on the second character.
            if (得意先コード.Length != 8)
            {
                return TOKCODE_FORMAT_ERROR;
            }

            char c = 得意先コード[0];
            if (c < 'A' || 'Z' < c) return TOKCODE_FORMAT_ERROR;
            // Positions 1 to 7 must be ASCII digits; the length test above keeps the index in
            // range.
            for (int i = 1; i < 8; i++)
            {
                c = 得意先コード[i];
                if (c < '0' || '9' < c) return TOKCODE_FORMAT_ERROR;
            }

            return ret;
        }
    }
}
