/*
 * Maintains one customer master record through a data-input form. OpenALcl creates the customer
 * and employee master objects, stores them in the form's shared area and makes the customer master
 * the main table. TransferFromDB and TransferToDB then copy sixteen fields between that object's
 * Data and the form items, in opposite directions. Central answers search-list requests with list
 * models. OpenALcl has to run before either transfer, because both read the objects back from the
 * shared area and would otherwise get null.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;

using Hanbai;
using LansaTix.WorkFrame;

namespace TokMasterMntApp
{
    public class TokMasterMnt : Hanbai.HanbaiDataInputApp
    {
        /// <summary>
        /// 業務アプリケーションの処理に必要な入出力域の領域を定義しているインターフェースです。
        /// </summary>
        /// <remarks>
        /// 基本的にこのインターフェースに、独立業務データオブジェクトを列挙しておくように作ります。
        /// </remarks>
        public interface Common
        {
            /// <summary>
            /// Filled by OpenALcl. Both common classes of this app back each property with a single
            /// field, so every item interface sees the same instances.
            /// </summary>
            Hanbai.従業員マスタ 従業員マスタ { get; set; }
            Hanbai.得意先マスタ 得意先マスタ { get; set; }
        }

        /// <summary>
        /// フォームを開く直前のイベントの処理を定義します。
        /// </summary>
        /// <param name="fb">このフォームのフォームベースです。</param>
        /// <returns>正常終了の場合は、Trueを返します。</returns>
        public override bool OpenALcl(LansaTix.WorkFrame.FormBase fb)
        {
            // The base result is not checked; this override returns true once the objects are set
            // up.
            base.OpenALcl(fb);

            // The cast fails with InvalidCastException unless fb is a FormSuper whose common
            // object implements TokMasterMnt.Common.
            TokMasterMnt.Common fbcm = (TokMasterMnt.Common)((LansaTix.WorkFrame.FormSuper)fb).getCommon();

            // Both objects get this app as their SyveTec.DataApp; a second OpenALcl on the same
            // form replaces them with fresh instances.
            fbcm.得意先マスタ = new Hanbai.得意先マスタ((SyveTec.DataApp)this);
            fbcm.従業員マスタ = new Hanbai.従業員マスタ((SyveTec.DataApp)this);

            // MainTable and the shared area now hold the same customer master instance, so records
            // the base class handles through MainTable are the ones the transfers read and write.
            this.MainTable = fbcm.得意先マスタ;

            return true;
        }

        /// <summary>
        /// データベースから画面へのデータの読込を行います。
        /// </summary>
        /// <param name="FB">このフォームのフォームベースです。</param>
        /// <returns>正常処理の戻り値(1=この時点では確実に正常終了)を返します。</returns>
        /// <remarks>データはできるだけ内部の独立業務データオブジェクトを利用するよう心がけてください。</remarks>
        protected override int TransferFromDB(LansaTix.WorkFrame.FormBase FB)
        {
            TokMasterMnt.Common fbcm = (TokMasterMnt.Common)((LansaTix.WorkFrame.FormSuper)FB).getCommon(); // FBの共用領域を参照

            Hanbai.得意先マスタ jrm_tok = fbcm.得意先マスタ;

            // Each form item ii_X receives the matching getter of the current record. The same
            // sixteen items appear in TransferToDB, so a field added here needs its setter line
            // there too.
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_得意先コード, jrm_tok.Data.Get得意先コード());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_得意先名称, jrm_tok.Data.Get得意先名称());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_得意先名称カナ, jrm_tok.Data.Get得意先名称カナ());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_郵便番号, jrm_tok.Data.Get郵便番号());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_住所1, jrm_tok.Data.Get住所1());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_住所2, jrm_tok.Data.Get住所2());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_電話番号, jrm_tok.Data.Get電話番号());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_Fax番号, jrm_tok.Data.GetFax番号());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_従業員コード, jrm_tok.Data.Get従業員コード());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_ランク, jrm_tok.Data.Getランク());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_締日, jrm_tok.Data.Get締日());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_支払月区分, jrm_tok.Data.Get支払月区分());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_支払日, jrm_tok.Data.Get支払日());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_税期間区分, jrm_tok.Data.Get税期間区分());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_税端数桁区分, jrm_tok.Data.Get税端数桁区分());
            FB.setValue(TokMasterMntApp.TokMasterMntFormBase.ii_税端数処理区分, jrm_tok.Data.Get税端数処理区分());
            // No step above reports failure, so the result is always 1.
            int ret = 1;
            return ret;
        }

        /// <summary>
        /// データベースへ入力されたデータの反映を行います。
        /// </summary>
        /// <param name="FB">このフォームのフォームベースです。</param>
        /// <remarks>データはできるだけ内部の独立業務データオブジェクトを利用するよう心がけてください。</remarks>
        protected override void TransferToDB(LansaTix.WorkFrame.FormBase FB)
        {
            TokMasterMnt.Common fbcm = (TokMasterMnt.Common)((LansaTix.WorkFrame.FormSuper)FB).getCommon(); // FBの共用領域を参照

            Hanbai.得意先マスタ jrm_tok = fbcm.得意先マスタ;

            // Copies each form item back through the matching setter, in the same order as
            // TransferFromDB.
            jrm_tok.Data.Set得意先コード(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_得意先コード));
            jrm_tok.Data.Set得意先名称(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_得意先名称));
            jrm_tok.Data.Set得意先名称カナ(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_得意先名称カナ));
            jrm_tok.Data.Set郵便番号(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_郵便番号));
            jrm_tok.Data.Set住所1(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_住所1));
            jrm_tok.Data.Set住所2(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_住所2));
            jrm_tok.Data.Set電話番号(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_電話番号));
            jrm_tok.Data.SetFax番号(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_Fax番号));
            jrm_tok.Data.Set従業員コード(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_従業員コード));
            jrm_tok.Data.Setランク(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_ランク));
            jrm_tok.Data.Set締日(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_締日));
            jrm_tok.Data.Set支払月区分(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_支払月区分));
            jrm_tok.Data.Set支払日(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_支払日));
            jrm_tok.Data.Set税期間区分(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_税期間区分));
            jrm_tok.Data.Set税端数桁区分(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_税端数桁区分));
            jrm_tok.Data.Set税端数処理区分(FB.getValue(TokMasterMntApp.TokMasterMntFormBase.ii_税端数処理区分));
        }

        /// <summary>
        /// 画面での検索入力に応じて処理を行います。
        /// </summary>
        /// <param name="FB">このフォームのフォームベースです。</param>
        /// <param name="RM_Object">画面でのデータ検索入力のときに返されたデータです。</param>
        /// <returns>処理後のデータを返します。</returns>
        public object Central(LansaTix.WorkFrame.FormBase FB, object RM_Object)
        {
            object Central = null;
            // A null request yields null without building any model.
            if (RM_Object == null)
            {
                return null;
            }
            else if ((RM_Object is string))
            {
                // Requests are matched by exact string: "得意先コード_SList" gives the customer code
                // list model and "従業員コード_SList" gives the employee code list model. Any other
                // string, or any non-string object, leaves Central null.
                if (Conversions.ToString(RM_Object).Equals("得意先コード_SList"))
                {
                    // Each request builds a new model on the connection GetConnection returns at
                    // that moment.
                    Central = Hanbai.得意先コードSlistModel.CreateModel(GetConnection());
                }
                else if (Conversions.ToString(RM_Object).Equals("従業員コード_SList"))
                {
                    Central = Hanbai.従業員コードSListModel.CreateModel(GetConnection());
                }
            }
            return Central;
        }
    }
}
