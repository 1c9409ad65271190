/*
 * Supplies the cloud endpoints and sign-in identifiers for the resource group that the registry
 * names. The constructor reads the group once through RegistryEntity.GetResourceGroup, and every
 * property then indexes a fixed table with it, so the group stays fixed for the life of the single
 * instance. Domain is replaced by the CloudDomain application setting whenever that setting is
 * non-empty. The three service URIs are Domain with a fixed path appended, so the override moves
 * all of them together, while ClientId, TenantId and ApiScope always come from the table.
 */
using Mileria.IndustrialCloud.Entities;
using System.Collections.Generic;
using Mileria.IndustrialCloud.Models;

namespace Mileria.IndustrialCloud.Environments
{
    /// <summary>
    /// Cloud関係で使用する環境
    /// </summary>
    internal class CloudEnvironment
    {
        /// <summary>
        /// リソースグループごとの情報を保持する辞書
        /// Key ：リソースグループ
        /// Value ：Domain、ClientID、TenantID、ApiScopeのタプル
        /// </summary>
        private static readonly Dictionary<ResourceGroup, (string, string, string, string[])> ResouceGroupConfiguration =

            new Dictionary<ResourceGroup, (string, string, string, string[])>()
            {
                {
                    // Tuple order is Domain, ClientId, TenantId, ApiScope, which the properties
                    // read as Item1 to Item4. ApiScope returns the array stored here, so a caller
                    // that changes its elements changes them for every later read.
                    ResourceGroup.Sbx,
                    (
                        "https://sbx.cloud-platform.example",
                        "<client-id-dev>",
                        "<tenant-id-dev>",
                        new string[]
                        {
                            "api://<api-app-id-dev>/access_as_user"
                        }
                    )
                },
                {
                    // Sbx, Tst, Dev and Stg use identical client ID, tenant ID and scope strings;
                    // only their domains differ.
                    ResourceGroup.Tst,
                    (
                        "https://tst.cloud-platform.example",
                        "<client-id-dev>",
                        "<tenant-id-dev>",
                        new string[]
                        {
                            "api://<api-app-id-dev>/access_as_user"
                        }
                    )
                },
                {
                    ResourceGroup.Dev,
                    (
                        "https://dev.cloud-platform.example",
                        "<client-id-dev>",
                        "<tenant-id-dev>",
                        new string[]
                        {
                            "api://<api-app-id-dev>/access_as_user"
                        }
                    )
                },
                                {
                    // The table holds one entry for each of the eight groups GetResourceGroup can
                    // return, so indexing by currentGroup does not miss.
                    ResourceGroup.Stg,
                    (
                        "https://stg.cloud-platform.example",
                        "<client-id-dev>",
                        "<tenant-id-dev>",
                        new string[]
                        {
                            "api://<api-app-id-dev>/access_as_user"
                        }
                    )
                },
                {
                    // Evl, Poc, Pre and Prd each have their own client ID, tenant ID and scope.
                    ResourceGroup.Evl,
                    (
                        "https://evl.cloud-platform.example",
                        "<client-id-evl>",
                        "<tenant-id-evl>",
                        new string[]
                        {
                            "api://<api-app-id-evl>/access_as_user"
                        }
                    )
                },
                {
                    ResourceGroup.Poc,
                    (
                        "https://poc.cloud-platform.example",
                        "<client-id-poc>",
                        "<tenant-id-poc>",
                        new string[]
                        {
                            "api://<api-app-id-poc>/access_as_user"
                        }
                    )
                },
                {
                    ResourceGroup.Pre,
                    (
                        "https://pre.cloud-platform.example",
                        "<client-id-pre>",
                        "<tenant-id-pre>",
                        new string[]
                        {
                            "api://<api-app-id-pre>/access_as_user"
                        }
                    )
                },
                {
                    // Prd is what GetResourceGroup returns when the registry key or value is
                    // absent, unrecognized or unreadable, so this entry is used on a machine
                    // without that setting.
                    ResourceGroup.Prd,
                    (
                        "https://cloud-platform.example",
                        "<client-id-prd>",
                        "<tenant-id-prd>",
                        new string[]
                        {
                            "api://<api-app-id-prd>/access_as_user"
                        }
                    )
                }
            };

        /// <summary>
        /// ストレージサービスのエンドポイント
        /// </summary>
        private static readonly string StorageServiceEndpoint = "/api/sharedstorage";

        /// <summary>
        /// プラットフォームサービスのストレージサービスのエンドポイント
        /// </summary>
        private static readonly string StorageServiceFeEndpoint = "/sharedstorage/items/list";

        /// <summary>
        /// プラットフォームサービスのエンドポイント
        /// </summary>
        private static readonly string PlatformServiceEndpoint = "/api/platform";

        /// <summary>
        /// 現在のリソースグループ
        /// </summary>
        private ResourceGroup currentGroup = ResourceGroup.Prd;

        /// <summary>
        /// 認証等で使用するDomain
        /// The CloudDomain setting, when given, replaces the domain of the resource group.
        /// </summary>
        internal string Domain => string.IsNullOrEmpty(Properties.Settings.Default.CloudDomain) ? ResouceGroupConfiguration[currentGroup].Item1 : Properties.Settings.Default.CloudDomain;

        /// <summary>
        /// 認証等で使用するClientID
        /// </summary>
        internal string ClientId => ResouceGroupConfiguration[currentGroup].Item2;

        /// <summary>
        /// 認証等で使用するTenantID
        /// </summary>
        internal string TenantId => ResouceGroupConfiguration[currentGroup].Item3;

        /// <summary>
        /// 認証等で使用するApiScope
        /// </summary>
        internal string[] ApiScope => ResouceGroupConfiguration[currentGroup].Item4;

        /// <summary>
        /// プラットフォームサービスのURI
        /// Domain + /api/platform
        /// </summary>
        internal string PlatformServiceUri => Domain + PlatformServiceEndpoint;

        /// <summary>
        /// ストレージサービスのURI
        /// Domain + /api/sharedstorage
        /// </summary>
        internal string StorageServiceUri => Domain + StorageServiceEndpoint;

        /// <summary>
        /// プラットフォームサービスのストレージサービスのURI
        /// Domain + /sharedstorage/items/list
        /// </summary>
        internal string StorageServiceFeUri => Domain + StorageServiceFeEndpoint;

        /// <summary>
        /// シングルトンな<see cref="CloudEnvironment"/>のインスタンス
        /// </summary>
        private static CloudEnvironment instance = null;

        /// <summary>
        /// シングルトンインスタンス呼び出し
        /// </summary>
        /// <returns><see cref="CloudEnvironment"/>のインスタンス</returns>
        internal static CloudEnvironment GetInstance()
        {
            // Created on first use with no lock, and the registry is read only at that moment.
            if (instance == null)
            {
                instance = new CloudEnvironment();
            }

            // Every caller shares this instance, so all of them see the same group and URIs.
            return instance;
        }

        /// <summary>
        /// プライベートコンストラクタ
        /// </summary>
        private CloudEnvironment()
        {
            // Overwrites the Prd field default. For example, with rg set to "stg" and no
            // CloudDomain setting, PlatformServiceUri becomes the Stg domain followed by
            // "/api/platform". Changing the registry afterwards has no effect on this instance.
            currentGroup = RegistryEntity.GetResourceGroup();

        }
    }
}
