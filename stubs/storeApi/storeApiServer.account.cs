// Stands in for the store's web API server: customers' accounts (passwords kept as the app
// encrypts them with mySecurity), their delivery addresses, their payment methods and the
// messages they send the store (from a signed-in account, with text).
using System;
using System.Collections.Generic;
using System.Linq;
using velmeTia;

namespace storeApi
{
    public partial class storeApiServer
    {
        private const int deleteAccountCodeMinutes = 10;
        private Random random = new Random();

        private void addAccountRoutes()
        {
            addRoute("GET", "getWebLoginUserWs", 2, (a, b) => getWebLoginUser(defineVariable.mySecurity.Decrypt(decodeArg(a[0])), defineVariable.mySecurity.Decrypt(decodeArg(a[1]))));
            addRoute("POST", "registerNewAccountWs", 0, (a, b) => registerNewAccount(readBody<webLoginUser>(b)));
            addRoute("POST", "updateWebUserProfileWs", 0, (a, b) =>
            {
                webLoginUser tempSent = readBody<webLoginUser>(b);
                webLoginUser tempUser = data.getWebLoginUser(tempSent.vLoginID);
                if (tempUser == null)
                {
                    return new webLoginUser { vErrorMsg = "No account " + tempSent.vLoginID };
                }
                tempUser.vFirstName = tempSent.vFirstName;
                tempUser.vLastName = tempSent.vLastName;
                tempUser.vPhoneNo = tempSent.vPhoneNo;
                tempUser.vPhoneNoExtension = tempSent.vPhoneNoExtension;
                return tempUser;
            });
            addRoute("POST", "updateWebUserPasswordtWs", 0, (a, b) =>
            {
                webLoginUser tempSent = readBody<webLoginUser>(b);
                webLoginUser tempUser = data.getWebLoginUser(tempSent.vLoginID);
                if (tempUser == null || defineVariable.mySecurity.Decrypt(tempUser.vPassword) != defineVariable.mySecurity.Decrypt(tempSent.vOldPassword))
                {
                    return new webLoginUser { vErrorMsg = "The old password is not right." };
                }
                tempUser.vPassword = tempSent.vPassword;
                return tempUser;
            });
            addRoute("POST", "restEmailPasswordWs", 1, (a, b) =>
            {
                webLoginUser tempUser = data.getWebLoginUser(decodeArg(a[0]));
                if (tempUser == null)
                {
                    return false;
                }
                string tempPassword = random.Next(10000000, 99999999).ToString();
                tempUser.vPassword = defineVariable.mySecurity.Encrypt(tempPassword);
                mailOutbox.send(tempUser.vLoginID, data.store.vTitle + ": your new password", "Your new password is " + tempPassword);
                return true;
            });
            addRoute("POST", "requestDeleteAccountOneTimeCode", 1, (a, b) =>
            {
                webLoginUser tempUser = data.getWebLoginUser(decodeArg(a[0]));
                if (tempUser == null)
                {
                    return false;
                }
                data.deleteAccountOneTimeCode[tempUser.vLoginID] = random.Next(100000, 999999).ToString();
                data.deleteAccountOneTimeCodeTime[tempUser.vLoginID] = DateTime.Now;
                mailOutbox.send(tempUser.vLoginID, data.store.vTitle + ": code for deleting your account",
                    "Your one-time code is " + data.deleteAccountOneTimeCode[tempUser.vLoginID] + ", for " + deleteAccountCodeMinutes + " minutes.");
                return true;
            });
            addRoute("POST", "deleteAccount", 2, (a, b) => deleteAccount(decodeArg(a[0]), decodeArg(a[1])));
            addRoute("GET", "getWebLoginUserNumOfComingWs", 1, (a, b) => (double)data.listOrder.Count(x => string.Equals(x.vCustomerID, decodeArg(a[0]), StringComparison.OrdinalIgnoreCase)));

            addRoute("GET", "getListDeliveryAddressWs", 1, (a, b) => data.listDeliveryAddress.Where(x => isOfCustomer(x.vCustomerID, decodeArg(a[0]))).ToList());
            addRoute("GET", "getDeliveryAddressWs", 1, (a, b) => data.listDeliveryAddress.FirstOrDefault(x => x.vID == decodeArg(a[0])) ?? new deliveryAddress());
            addRoute("GET", "getDefaultDeliveryAddressWs", 1, (a, b) => data.listDeliveryAddress.FirstOrDefault(x => isOfCustomer(x.vCustomerID, decodeArg(a[0])) && x.vIsUseDefault) ?? new deliveryAddress());
            addRoute("POST", "saveDeliveryAddressWs", 0, (a, b) =>
            {
                deliveryAddress tempAddress = readBody<deliveryAddress>(b);
                if (tempAddress.vID == "")
                {
                    tempAddress.vID = posCommonApi.buildNewID("d");
                }
                tempAddress.vLastUpdateTime = DateTime.Now;
                data.listDeliveryAddress.RemoveAll(x => x.vID == tempAddress.vID);
                data.listDeliveryAddress.Add(tempAddress);
                return true;
            });
            addRoute("POST", "setDeliveryAddressDefaultAddressWS", 0, (a, b) =>
            {
                deliveryAddress tempAddress = readBody<deliveryAddress>(b);
                return setDefault(data.listDeliveryAddress.Where(x => isOfCustomer(x.vCustomerID, tempAddress.vCustomerID)).ToList(), tempAddress.vID, x => x.vID, (x, y) => x.vIsUseDefault = y);
            });

            addRoute("POST", "saveClientMessageWs", 0, (a, b) =>
            {
                clientMessage tempMessage = readBody<clientMessage>(b);
                if (string.IsNullOrWhiteSpace(tempMessage.vRequestMessage) || data.getWebLoginUser(tempMessage.vLoginID) == null)
                {
                    return false;
                }
                if (tempMessage.vID == "")
                {
                    tempMessage.vID = posCommonApi.buildNewID("c");
                    tempMessage.vCreatedTime = DateTime.Now;
                }
                tempMessage.vLastUpdateTime = DateTime.Now;
                data.listClientMessage.RemoveAll(x => x.vID == tempMessage.vID);
                data.listClientMessage.Add(tempMessage);
                return true;
            });

            addRoute("GET", "getListPaymentMethodWs", 1, (a, b) => data.listPaymentMethod.Where(x => isOfCustomer(x.vCustomerID, decodeArg(a[0]))).ToList());
            addRoute("GET", "getDefaultPaymentMethodWs", 1, (a, b) => data.listPaymentMethod.FirstOrDefault(x => isOfCustomer(x.vCustomerID, decodeArg(a[0])) && x.vIsUseDefault) ?? new paymentMethod());
            addRoute("POST", "savePaymentMethodWs", 0, (a, b) => savePaymentMethod(readBody<paymentMethod>(b)));
            addRoute("POST", "savePaymentMethodAsTokenWs", 0, (a, b) =>
            {
                paymentMethod tempPaymentMethod = readBody<paymentMethod>(b);
                tempPaymentMethod.vToken = posCommonApi.buildNewID("k");
                return savePaymentMethod(tempPaymentMethod);
            });
            addRoute("POST", "setPaymentMethodDefaultPaymentWS", 0, (a, b) =>
            {
                paymentMethod tempPaymentMethod = readBody<paymentMethod>(b);
                return setDefault(data.listPaymentMethod.Where(x => isOfCustomer(x.vCustomerID, tempPaymentMethod.vCustomerID)).ToList(), tempPaymentMethod.vID, x => x.vID, (x, y) => x.vIsUseDefault = y);
            });
            addRoute("POST", "deletePaymentMethodWs", 2, (a, b) => data.listPaymentMethod.RemoveAll(x => x.vID == decodeArg(a[0]) && (decodeArg(a[1]) == "" || isOfCustomer(x.vCustomerID, decodeArg(a[1])))) > 0);
        }

        private static bool isOfCustomer(string initCustomerID, string initLoginID)
        {
            return string.Equals(initCustomerID, initLoginID, StringComparison.OrdinalIgnoreCase);
        }

        // The account with the right password only; else an empty one telling why.
        private webLoginUser getWebLoginUser(string initLoginID, string initPassword)
        {
            webLoginUser tempUser = data.getWebLoginUser(initLoginID);
            if (tempUser == null || defineVariable.mySecurity.Decrypt(tempUser.vPassword) != initPassword)
            {
                return new webLoginUser { vErrorMsg = "Invalid login ID or password." };
            }
            tempUser.vLastLoginTime = DateTime.Now;
            return tempUser;
        }

        // A new account gets its reward card, whose ID is the login ID.
        private webLoginUser registerNewAccount(webLoginUser initUser)
        {
            if (data.getWebLoginUser(initUser.vLoginID) != null)
            {
                return new webLoginUser { vErrorMsg = "The account " + initUser.vLoginID + " exists already." };
            }
            initUser.vActive = true;
            initUser.vFirstComingDate = DateTime.Now;
            data.listWebLoginUser.Add(initUser);
            if (data.getReward(initUser.vLoginID) == null)
            {
                data.listReward.Add(new reward
                {
                    vID = posCommonApi.buildNewID("r"),
                    vRewardID = initUser.vLoginID,
                    vEmail = initUser.vLoginID,
                    vFirstName = initUser.vFirstName,
                    vLastName = initUser.vLastName,
                    vPhoneNo = initUser.vPhoneNo,
                    vStoreID = data.store.vStoreID,
                    vIssueTime = DateTime.Now,
                    vIssueBy = "webOrder"
                });
            }
            return initUser;
        }

        // Only with the code mailed for it, within its minutes; the account goes with its addresses
        // and payment methods.
        private bool deleteAccount(string initLoginID, string initOneTimeCode)
        {
            if (!data.deleteAccountOneTimeCode.ContainsKey(initLoginID) || data.deleteAccountOneTimeCode[initLoginID] != initOneTimeCode
                || DateTime.Now - data.deleteAccountOneTimeCodeTime[initLoginID] > TimeSpan.FromMinutes(deleteAccountCodeMinutes))
            {
                return false;
            }
            data.deleteAccountOneTimeCode.Remove(initLoginID);
            data.listWebLoginUser.RemoveAll(x => isOfCustomer(x.vLoginID, initLoginID));
            data.listDeliveryAddress.RemoveAll(x => isOfCustomer(x.vCustomerID, initLoginID));
            data.listPaymentMethod.RemoveAll(x => isOfCustomer(x.vCustomerID, initLoginID));
            return true;
        }

        private bool savePaymentMethod(paymentMethod initPaymentMethod)
        {
            if (initPaymentMethod.vID == "")
            {
                initPaymentMethod.vID = posCommonApi.buildNewID("p");
            }
            initPaymentMethod.vLastUpdateTime = DateTime.Now;
            data.listPaymentMethod.RemoveAll(x => x.vID == initPaymentMethod.vID);
            data.listPaymentMethod.Add(initPaymentMethod);
            return true;
        }

        // Marks the one item of the customer's list as the default and the others not.
        private static bool setDefault<T>(List<T> initList, string initID, Func<T, string> initGetID, Action<T, bool> initSetDefault)
        {
            if (!initList.Any(x => initGetID(x) == initID))
            {
                return false;
            }
            foreach (T tempItem in initList)
            {
                initSetDefault(tempItem, initGetID(tempItem) == initID);
            }
            return true;
        }
    }
}
